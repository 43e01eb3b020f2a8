' Pulls values out of JSON text in two ways: by scanning a string with index positions, and by
' parsing it into a tree of dictionaries and lists. The scanners pass a ByRef position from call
' to call. GetNextDataPair reads one name and value with GetNextName and GetNextValue, and relies
' on i_GetPositionOfContentEnd to skip over nested arrays and objects.
' i_SaveAltmetricInfoForTimeFrameQuery, SaveAltmetricInfoForOneTitle and the Extract*Values
' helpers loop over those pairs to write one tab-separated row per result, whose columns match
' WriteAltmetricInfoHeaders. A separate folder walk writes one row per .json file, o_ParseJson
' builds the tree that o_JsonMember, s_JsonText and l_JsonList read by dotted path, and a page
' fetcher retries failed downloads.
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.IO
Module JSON
    ''' <summary>
    ''' Parses a JSON string to extract the main content name and node type values for all the content
    ''' in the input text
    ''' </summary>
    ''' <param name="sText"></param>
    ''' <param name="sStartText"></param>
    ''' <param name="sNodeName"></param>
    ''' <param name="sNodeType"></param>
    ''' <param name="iNodeCount"></param>
    ''' <param name="sGetType"></param>
    ''' <remarks>Parses text beginning with sStartText.
    ''' For each object, starting at the first { after it, it takes
    ''' 1. the first quoted string as the name; and
    ''' 2. the first quoted value after the next "types" as the type.
    ''' It puts the name value into the array sNodeName and the type
    ''' value into sNodeType.
    ''' After each object it moves on to the next occurence of },
    ''' If sGetType is given, only nodes of this type are kept.
    ''' </remarks>
    Public Sub ExtractAllNodeTypesMainStrings(ByRef sText As String, _
                                              ByRef sStartText As String, _
                                              ByRef sNodeName() As String, _
                                              ByRef sNodeType() As String, _
                                              ByRef iNodeCount As Integer, _
                                              Optional ByRef sGetType As String = "")
        Dim iTextLength As Integer = sText.Length
        ' The search only starts at sStartText; if it is absent or has no "{" after it, the arrays
        ' and iNodeCount are left as they were.
        Dim iStart As Integer = sText.IndexOf(sStartText)
        Dim iTemp As Integer
        Dim iTemp2 As Integer

        If iStart < 0 Then
            Return
        End If
        'Get to the next {
        iStart = sText.IndexOf("{", iStart + 1)
        If iStart < 0 Then
            Return
        End If

        ' Each pass reads one object, then jumps to the next "}," after it; the loop ends when no
        ' further "}," exists, because IndexOf then gives -1.
        Do While iStart > 0 And iStart < iTextLength
            'Get the name
            iTemp = sText.IndexOf("""", iStart + 1)
            If iTemp < 0 Then
                Return
            End If
            iTemp2 = sText.IndexOf("""", iTemp + 1)
            If iTemp2 < 0 Then
                Return
            End If
            ' The count is raised before storing, so a caller starting from 0 gets its first node
            ' at index 1 and index 0 stays unused; later calls add to the same count.
            iNodeCount = iNodeCount + 1
            ' Both arrays grow together so they stay parallel: the first growth is straight to
            ' 1000, and after that the size is twice the count, e.g. a count of 1000 gives a new
            ' upper bound of 2000.
            If iNodeCount >= UBound(sNodeName) Then
                If UBound(sNodeName) < 1000 Then
                    ReDim Preserve sNodeName(1000)
                    ReDim Preserve sNodeType(1000)
                Else
                    ReDim Preserve sNodeName(iNodeCount * 2)
                    ReDim Preserve sNodeType(iNodeCount * 2)
                End If
            End If
            ' The name is the text between the first two quotes after the current position, e.g.
            ' {"abc": ... gives abc.
            sNodeName(iNodeCount) = sText.Substring(iTemp + 1, iTemp2 - iTemp - 1)
            iStart = iTemp2 + 1
            'Now see if there is a type
            iTemp = sText.IndexOf("""types""", iStart + 1)
            ' When no "types" key is found after the name, the node is kept even if sGetType is
            ' set, and its type slot is left untouched. The search is not limited to the current
            ' object.
            If iTemp > 0 Then
                'Pick up the value after this
                iTemp = iTemp + 7
                iTemp = sText.IndexOf("""", iTemp + 1)
                If iTemp < 0 Then
                    'Back out
                    iNodeCount = iNodeCount - 1
                    Return
                End If
                iTemp2 = sText.IndexOf("""", iTemp + 1)
                If iTemp2 < 0 Then
                    'Back out
                    iNodeCount = iNodeCount - 1
                    Return
                End If
                ' A caller that passes Nothing for the type array can still filter by sGetType,
                ' but no type is stored.
                If sNodeType Is Nothing Then
                    If sGetType <> "" Then
                        If sGetType <> sText.Substring(iTemp + 1, iTemp2 - iTemp - 1) Then
                            ' A node of another type is dropped by taking the count back, so the
                            ' next matching node reuses the slot.
                            iNodeCount = iNodeCount - 1
                        End If
                    End If
                Else
                    sNodeType(iNodeCount) = sText.Substring(iTemp + 1, iTemp2 - iTemp - 1)
                    If sGetType <> "" Then
                        If sGetType <> sNodeType(iNodeCount) Then
                            iNodeCount = iNodeCount - 1
                        End If
                    End If
                End If
            End If
            'Get the location of the end of this object
            iStart = sText.IndexOf("},", iStart + 1)
        Loop

    End Sub
    ''' <summary>
    ''' Extracts all the name value pairs from a JSON array
    ''' </summary>
    ''' <param name="sText"></param>
    ''' <param name="sNodeName"></param>
    ''' <param name="sNodeValue"></param>
    ''' <param name="iNodeCount"></param>
    ''' <remarks>Must be called with a pointer to the start of the array
    ''' Cal be called iteratively.</remarks>
    Public Sub ExtractAllNameValuePairs(ByRef sText As String, _
                                        ByRef sNodeName() As String, _
                                        ByRef sNodeValue() As String, _
                                        ByRef iNodeCount As Integer)
        ' Example {"a":1,"b":"x"} gives a=1 and b=x, stored at iNodeCount+1 and iNodeCount+2.
        Dim iTextLength As Integer = sText.Length
        Dim iStart As Integer
        Dim iTemp As Integer
        Dim iTemp2 As Integer
        'Get the first {
        iStart = sText.IndexOf("{")
        If iStart < 0 Then
            Return
        End If
        ' The loop ends on any Return, or when a quoted value has no comma after it, which sets
        ' iStart to -1.
        Do While iStart >= 0 And iStart < iTextLength
            'Get the name of the name value pair
            iTemp = sText.IndexOf("""", iStart + 1)
            If iTemp < 0 Then
                Return
            End If
            iTemp2 = sText.IndexOf("""", iTemp + 1)
            If iTemp2 < 0 Then
                Return
            End If
            ' Arrays grow in the same way as in ExtractAllNodeTypesMainStrings, so names and
            ' values keep the same index.
            iNodeCount = iNodeCount + 1
            If iNodeCount >= UBound(sNodeName) Then
                If UBound(sNodeName) < 1000 Then
                    ReDim Preserve sNodeName(1000)
                    ReDim Preserve sNodeValue(1000)
                Else
                    ReDim Preserve sNodeName(iNodeCount * 2)
                    ReDim Preserve sNodeValue(iNodeCount * 2)
                End If
            End If
            sNodeName(iNodeCount) = sText.Substring(iTemp + 1, iTemp2 - iTemp - 1)
            'Now get the value following this
            iStart = sText.IndexOf(":", iTemp2 + 1)
            ' This makes sure there is at least one character after the colon for the Substring
            ' test that follows.
            If iStart > iTextLength - 2 Then
                Return
            End If
            'If the next character is a ", then pick up to the next "
            If sText.Substring(iStart + 1, 1) = """" Then
                ' The search starts at the character after the colon, so it finds the value's
                ' opening quote straight away.
                iTemp = sText.IndexOf("""", iStart + 1)
                If iTemp < 0 Then
                    Return
                End If
                iTemp2 = sText.IndexOf("""", iTemp + 1)
                If iTemp2 < 0 Then
                    Return
                End If
                ' The value is stored without its quotes; iStart moves to the comma that follows,
                ' or to -1 if there is none.
                sNodeValue(iNodeCount) = sText.Substring(iTemp + 1, iTemp2 - iTemp - 1)
                iStart = sText.IndexOf(",", iTemp2 + 1)
            Else
                'Otherwise pick up to the next , or }
                iTemp = sText.IndexOf(",", iStart + 1)
                If iTemp < 0 Then
                    iTemp = sText.IndexOf("}", iStart + 1)
                End If
                If iTemp < 0 Then
                    Return
                End If
                ' The unquoted value is everything between the colon and the next comma or "}",
                ' spaces included, e.g. "n": 5, gives " 5". iStart stays on the colon, so the next
                ' quote search lands on the following name.
                sNodeValue(iNodeCount) = sText.Substring(iStart + 1, iTemp - iStart - 1)
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Returns the body of the page as text, or "" after five failed attempts or at once on an
    ''' error whose message contains 400, 403, 404 or 414.
    ''' </summary>
    Public Function s_GetPageWaitAndTryAgainIfCantGetSimple(ByVal sURL As String, Optional ByRef sFormTitle As String = Nothing) As String

        'Gets a web page. If error, waits and tries again
        'up to 5 times
        Dim sData As String
        Dim wrGETURL As WebRequest
        Dim WResponse As System.Net.WebResponse
        Dim iAttempts As Integer = 1

        ' Attempts run from 1 to 5, and each failure other than the ones above waits before the
        ' next try, including after the fifth.
        Do
            Try
                wrGETURL = WebRequest.Create(sURL)
                WResponse = wrGETURL.GetResponse()
                ' Using disposes the response even if reading fails; the reader is closed first by
                ' hand.
                Using WResponse
                    Dim sr As New System.IO.StreamReader(WResponse.GetResponseStream())
                    sData = sr.ReadToEnd()
                    sr.Close()
                End Using
                Return sData
            Catch ex As Exception
                ' An error response still holds a stream, so it is closed before the retry.
                If TypeOf ex Is WebException AndAlso CType(ex, WebException).Response IsNot Nothing Then
                    CType(ex, WebException).Response.Close()
                End If
                'We ignore 403 forbidden, 404 not found, 414 Request too long and 400 bad request errors
                'Otherwise wait and try again
                If ex.Message.IndexOf("404") >= 0 _
                    Or ex.Message.IndexOf("414") >= 0 _
                    Or ex.Message.IndexOf("400") >= 0 Or ex.Message.IndexOf("403") >= 0 Then
                    ' The status codes are matched as text anywhere in the exception message, not
                    ' read from a status property.
                    sData = ""
                    Return sData
                Else
                    ' The wait is 10 seconds times the attempt number: 10, 20, 30, 40 then 50
                    ' seconds, up to 150 seconds in all.
                    Threading.Thread.Sleep(1000 * iAttempts * 10)
                End If
                ' sFormTitle is ByRef so the caller can show progress; it is only set when the
                ' caller passed a string.
                If Not sFormTitle Is Nothing Then
                    sFormTitle = "s_GetPageWaitIfCantGet " & iAttempts.ToString & "@" & sURL & " " & ex.Message
                End If
                ' Processes window messages that were queued while the thread slept.
                System.Windows.Forms.Application.DoEvents()

            End Try
            iAttempts = iAttempts + 1
        Loop While iAttempts <= 5

        ' Reached only when all five attempts failed with retryable errors.
        sData = ""
        Return sData
    End Function
    ''' <summary>
    ''' Walks the top-level pairs of one page of results, writes each object of the "results" array
    ''' as one row prefixed by iPage and a tab, and returns the number of rows written.
    ''' </summary>
    Public Function i_SaveAltmetricInfoForTimeFrameQuery(ByRef sJSON As String, _
                                                         ByVal iPage As Integer, _
                                                         ByRef swOut As System.IO.StreamWriter) As Integer
        'Saves one line of information for each result in a page of query results
        'Returns the number of results saved
        Dim iStart As Integer = sJSON.IndexOf("{")
        Dim iResultStart As Integer
        Dim iResultEnd As Integer
        Dim iCount As Integer
        Dim sName As String
        Dim sValue As String
        Dim sResult As String
        If iStart < 0 Then
            Return 0
        End If
        ' Stepping past the opening brace lets GetNextDataPair read the first name instead of
        ' taking the whole object as a value.
        iStart = iStart + 1
        GetNextDataPair(sJSON, iStart, sName, sValue)
        ' The walk stops when the pair reader reports the end (iStart below 0) and the direct
        ' search below also fails, or when no name was read.
        Do While iStart > 0
            If sName = "" Then
                Exit Do
            End If
            If sName = "results" Then
                iResultStart = -1
                Do
                    ' iResultStart starts at -1 so the first search begins at 0.
                    ' i_GetPositionOfContentEnd is started just after the "{", so its level count
                    ' of 1 matches that brace.
                    iResultStart = sValue.IndexOf("{", iResultStart + 1)
                    iResultEnd = i_GetPositionOfContentEnd(sValue, iResultStart + 1, "{", "}")
                    If iResultEnd > 0 Then
                        ' The closing brace is left out, e.g. value {"a":1},{"b":2} gives {"a":1
                        ' first. SaveAltmetricInfoForOneTitle only reads pairs after the "{", so a
                        ' last bare value ends at the end of the string.
                        sResult = sValue.Substring(iResultStart, iResultEnd - iResultStart)
                        swOut.Write(iPage & vbTab)
                        SaveAltmetricInfoForOneTitle(sResult, swOut)
                        iCount = iCount + 1
                        ' The next "{" search starts from the closing brace of the object just
                        ' written, so the objects are taken in order.
                        iResultStart = iResultEnd
                    Else
                        ' Returns from the whole function once no further complete object is
                        ' found, so pairs after the results array are not read.
                        Return iCount
                    End If
                Loop
            End If
            GetNextDataPair(sJSON, iStart, sName, sValue)
            ' Fallback when pair reading fails: the marker "results":[ is 11 characters long, so a
            ' match at 20 makes the array text start at 31. iStart is set near the end so the loop
            ' runs once more and takes the results branch.
            If iStart < 0 Then
                'Try to find the results array directly
                iStart = sJSON.IndexOf("""results"":[")
                If iStart > 0 Then
                    iStart = iStart + 11
                    sName = "results"
                    sValue = sJSON.Substring(iStart)
                    iStart = sJSON.Length - 2
                End If
            End If
        Loop
        Return iCount
    End Function
    ''' <summary>
    ''' Writes one row of 57 tab-separated fields in the same order as WriteAltmetricInfoHeaders
    ''' after its first column. A key that never appears leaves its String as Nothing, which
    ''' concatenates as an empty field.
    ''' </summary>
    Public Sub SaveAltmetricInfoForOneTitle(ByRef sJSON As String, ByRef swOut As System.IO.StreamWriter)
        'Saves the information for one title as a line of tab separated values
        Dim sName As String
        Dim sValue As String
        Dim altmetric_id As String
        Dim arxiv_id As String
        Dim doi As String
        Dim pmid As String
        Dim nlmid As String
        Dim ssrn As String
        Dim url As String
        Dim details_url As String
        Dim cited_by_posts As String
        Dim added_on As String
        Dim published_on As String
        Dim title As String
        Dim subjects As String
        Dim tq As String
        Dim journal As String
        Dim score As String
        Dim cited_by_feeds_count As String
        Dim cited_by_msm_count As String
        Dim cited_by_wikipedia_count As String
        Dim cited_by_posts_count As String
        Dim cited_by_tweeters_count As String
        Dim cited_by_rdts_count As String
        Dim cited_by_fbwalls_count As String
        Dim cited_by_pinners_count As String
        Dim cited_by_rh_count As String
        Dim sOther As String
        Dim s1d As String
        Dim s2d As String
        Dim s3d As String
        Dim s4d As String
        Dim s5d As String
        Dim s6d As String
        Dim s1w As String
        Dim s1m As String
        Dim s3m As String
        Dim s1y As String
        Dim sAt As String
        Dim cited_by_gplus_count As String
        Dim schema As String
        Dim cited_by_accounts_count As String
        Dim cohorts As String
        Dim altmetric_jid As String
        Dim issns As String
        Dim last_updated As String
        Dim readers_count As String
        Dim context_journal_count As String
        Dim context_journal_rank As String
        Dim context_journal_pct As String
        Dim context_all_count As String
        Dim context_all_rank As String
        Dim context_all_pct As String
        Dim readers_mendeley As String
        Dim readers_connotea As String
        Dim readers_citeulike As String
        Dim is_oa As String
        Dim scopus_subjects As String
        Dim cited_by_qs_count As String
        'Replace escaped quotes
        If sJSON.IndexOf("\""") >= 0 Then
            ' GetNextName and GetNextValue end a quoted string at the next quote with no escape
            ' handling, so escaped quotes become apostrophes first. sJSON is ByRef, so the
            ' caller's string changes too.
            sJSON = sJSON.Replace("\""", "'")
        End If
        Dim iStart As Integer = sJSON.IndexOf("{")
        If iStart < 0 Then
            Return
        End If
        ' Skips the "{" so that pair reading starts at the first name.
        iStart = iStart + 1
        GetNextDataPair(sJSON, iStart, sName, sValue)
        ' OrElse keeps a pair that was read by running off the end of the text (iStart -1 but a
        ' name set); the check before the next read then ends the loop.
        Do While iStart > 0 OrElse sName <> ""
            If sName = "" Then
                Exit Do
            End If
            Select Case sName
                Case "altmetric_id"
                    altmetric_id = sValue
                Case "arxiv_id"
                    arxiv_id = sValue
                Case "doi"
                    doi = sValue
                Case "pmid"
                    pmid = sValue
                Case "nlmid"
                    nlmid = sValue
                Case "ssrn"
                    ssrn = sValue
                Case "details_url"
                    details_url = sValue
                Case "altmetric_jid"
                    altmetric_jid = sValue
                Case "is_oa"
                    is_oa = sValue
                Case "issns"
                    issns = sValue
                Case "history"
                    ' The nested object's text, already without its braces, fills the eleven
                    ' period variables through ByRef.
                    ExtractHistoryValues(sValue, s1d, s2d, s3d, s4d, s5d, s6d, s1w, s1m, s3m, s1y, sAt)
                Case "title"
                    ' Free-text values go through zPARSEURL.s_CleanTextToGoInHTMLQuotes before
                    ' output; ids, dates and counts are written as found.
                    title = zPARSEURL.s_CleanTextToGoInHTMLQuotes(sValue)
                Case "tq"
                    tq = zPARSEURL.s_CleanTextToGoInHTMLQuotes(sValue)
                Case "journal"
                    journal = zPARSEURL.s_CleanTextToGoInHTMLQuotes(sValue)
                Case "score"
                    score = sValue
                Case "url"
                    url = zPARSEURL.s_CleanTextToGoInHTMLQuotes(sValue)
                Case "added_on"
                    added_on = sValue
                Case "published_on"
                    published_on = sValue
                Case "last_updated"
                    last_updated = sValue
                Case "readers_count"
                    readers_count = sValue
                Case "readers"
                    ' The readers object fills three per-source counts; the total comes from the
                    ' separate readers_count key.
                    ExtractReaderValues(sValue, readers_mendeley, readers_connotea, readers_citeulike)
                Case "scopus_subjects"
                    scopus_subjects = zPARSEURL.s_CleanTextToGoInHTMLQuotes(sValue)
                Case "schema"
                    schema = sValue
                Case "cohorts"
                    cohorts = zPARSEURL.s_CleanTextToGoInHTMLQuotes(sValue)
                Case "context"
                    ' The context object holds "journal" and "all" sub-objects, each giving a
                    ' count, rank and pct.
                    ExtractContextValues(sValue, context_journal_count, context_journal_rank, context_journal_pct, _
                                         context_all_count, context_all_rank, context_all_pct)
                Case "cited_by_posts_count"
                    cited_by_posts_count = sValue
                Case "cited_by_tweeters_count"
                    cited_by_tweeters_count = sValue
                Case "cited_by_feeds_count"
                    cited_by_feeds_count = sValue
                Case "cited_by_msm_count"
                    cited_by_msm_count = sValue
                Case "cited_by_gplus_count"
                    cited_by_gplus_count = sValue
                Case "cited_by_accounts_count"
                    cited_by_accounts_count = sValue
                Case "cited_by_pinners_count"
                    cited_by_pinners_count = sValue
                Case "cited_by_wikipedia_count"
                    cited_by_wikipedia_count = sValue
                Case "cited_by_rh_count"
                    cited_by_rh_count = sValue
                Case "cited_by_posts"
                    cited_by_posts = zPARSEURL.s_CleanTextToGoInHTMLQuotes(sValue)
                Case "cited_by_rdts_count"
                    cited_by_rdts_count = sValue
                Case "cited_by_qs_count"
                    cited_by_qs_count = sValue
                Case "cited_by_fbwalls_count"
                    cited_by_fbwalls_count = sValue
                Case "subjects"
                    subjects = zPARSEURL.s_CleanTextToGoInHTMLQuotes(sValue)
                Case "images"
                    'Ignored
                Case Else
                    ' Unknown keys are gathered for the last column as a comma list with a
                    ' trailing comma, e.g. foo,bar,.
                    sOther = sOther & sName & ","
            End Select
            If iStart < 0 Then Exit Do
            GetNextDataPair(sJSON, iStart, sName, sValue)
        Loop
        ' The row is built over several Writes and only the WriteLine at the end closes it. The
        ' field order here must stay in step with WriteAltmetricInfoHeaders, or columns shift.
        swOut.Write(altmetric_id & vbTab & arxiv_id & vbTab & doi & vbTab & pmid & vbTab & nlmid & vbTab & ssrn & vbTab & _
                    url & vbTab & details_url & vbTab & cited_by_posts & vbTab)
        swOut.Write(s1d & vbTab & s2d & vbTab & s3d & vbTab & s4d & vbTab & s5d & vbTab & s6d & vbTab & _
                    s1w & vbTab & s1m & vbTab & s3m & vbTab & s1y & vbTab & sAt & vbTab)
        swOut.Write(added_on & vbTab & published_on & vbTab & title & vbTab & subjects & vbTab & tq & vbTab & journal & vbTab)
        swOut.Write(score & vbTab & readers_mendeley & vbTab & readers_connotea & vbTab & readers_citeulike & vbTab & readers_count & vbTab)
        swOut.Write(cited_by_feeds_count & vbTab & cited_by_msm_count & vbTab & cited_by_tweeters_count & vbTab & _
                    cited_by_rdts_count & vbTab & cited_by_fbwalls_count & vbTab)
        swOut.Write(cited_by_pinners_count & vbTab & cited_by_wikipedia_count & vbTab & cited_by_rh_count & vbTab & _
                    cited_by_qs_count & vbTab & cited_by_gplus_count & vbTab & cited_by_accounts_count & vbTab & cited_by_posts_count & vbTab)
        swOut.Write(cohorts & vbTab & context_journal_count & vbTab & context_journal_rank & vbTab & context_journal_pct & vbTab & _
                    context_all_count & vbTab & context_all_rank & vbTab & context_all_pct & vbTab & _
                    altmetric_jid & vbTab & issns & vbTab & last_updated & vbTab)
        swOut.WriteLine(is_oa & vbTab & scopus_subjects & vbTab & schema & vbTab & sOther)
    End Sub
    Public Sub ExtractAltmetricUnzippedJson(ByRef sRootFolder As String, _
                                        ByRef sResultsFile As String, _
                                        ByRef frmSearch As System.Windows.Forms.Form)
        Dim swAltmetricsOut As StreamWriter
        'Open file to save results to
        swAltmetricsOut = New StreamWriter(sResultsFile, False, System.Text.Encoding.UTF8)
        Try
            ' These 17 column names match, in order, the 17 values that
            ' ExtractAltmetricUnzippedJsonStreamFromJson writes per file.
            swAltmetricsOut.WriteLine("AltmetricID" & vbTab & "Doi" & vbTab & "PubDate" & vbTab & "Journal" & vbTab & "Type" & vbTab & "ScopusSubjects" & vbTab & _
                                           "Mendeley" & vbTab & "CiteULike" & vbTab & "Connotea" & vbTab & _
                                           "Blogs" & vbTab & "News" & vbTab & "Googleplus" & vbTab & "Twitter" & vbTab & "Facebook" & vbTab & _
                                           "Video" & vbTab & "Wikipedia" & vbTab & "TotalPosts")
            ExtractAltmetricUnzippedJsonStream(sRootFolder, swAltmetricsOut, frmSearch)

        Finally
            ' Finally closes the writer even if a file fails part way, so the rows already written
            ' are flushed.
            swAltmetricsOut.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Depth first: the .json files of a folder are processed before its subfolders, and all rows
    ''' go to the one shared writer.
    ''' </summary>
    Private Sub ExtractAltmetricUnzippedJsonStream(ByRef sFolder As String, _
                                        ByRef swAltmetricsOut As StreamWriter, _
                                        ByRef frmSearch As System.Windows.Forms.Form)

        Dim sFileName As String
        Dim asFiles() As String
        Dim iSubfolderNumber As Integer
        Dim iSubfolderCount As Integer
        Dim sSubfolder As String
        Dim asSubfolders() As String

        'Process all json files
        asFiles = System.IO.Directory.GetFiles(sFolder, "*.json")
        For Each sFileName In asFiles
            ExtractAltmetricUnzippedJsonStreamFromFile(sFileName, _
                               swAltmetricsOut)

        Next
        'Now pick up files in any subfolders
        asSubfolders = System.IO.Directory.GetDirectories(sFolder)
        ' UBound is -1 for an empty array, so the count is 0 when there are no subfolders.
        iSubfolderCount = UBound(asSubfolders) + 1
        For Each sSubfolder In asSubfolders
            iSubfolderNumber = iSubfolderNumber + 1
            ' The progress title shows the position among the current folder's own subfolders;
            ' nested calls overwrite it with their own numbers.
            frmSearch.Text = iSubfolderNumber & "/" & iSubfolderCount & ": " & sSubfolder & " Please wait..."
            System.Windows.Forms.Application.DoEvents()
            ExtractAltmetricUnzippedJsonStream(sSubfolder, swAltmetricsOut, frmSearch)
            System.Windows.Forms.Application.DoEvents()
        Next

    End Sub
    ''' <summary>
    ''' Reads the whole file into memory; each file yields exactly one output row.
    ''' </summary>
    Private Sub ExtractAltmetricUnzippedJsonStreamFromFile(ByRef sJsonFileName As String, _
                                        ByRef swAltmetricsOut As StreamWriter)
        Dim sJson As String
        Dim rstrReader As StreamReader
        'Open the file and process the json in it
        rstrReader = New StreamReader(sJsonFileName)
        sJson = rstrReader.ReadToEnd
        rstrReader.Close()

        ' The file's full text is passed on, so one row is written from it whatever it holds.
        ExtractAltmetricUnzippedJsonStreamFromJson(sJson, _
                                        swAltmetricsOut)
    End Sub
    Private Sub ExtractAltmetricUnzippedJsonStreamFromJson(ByRef sJson As String, _
                                        ByRef swAltmetricsOut As StreamWriter)
        Dim sCounts As String
        Dim sCites As String
        Dim iAltmetricID As Integer
        Dim iMen As Integer
        Dim iCon As Integer
        Dim iCul As Integer
        Dim iBlo As Integer
        Dim iNew As Integer
        Dim iTwi As Integer
        Dim iVid As Integer
        Dim iWik As Integer
        Dim iGoo As Integer
        Dim iRed As Integer
        Dim iFac As Integer
        Dim iPos As Integer
        Dim sPubDate As String
        Dim sType As String
        Dim sDOI As String
        Dim sTemp As String
        Dim sJournal As String
        Dim sScopus As String
        Dim iTot As Integer

        'Extract altmetrics data
        iAltmetricID = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sJson, """altmetric_id"":", ",")))
        sCounts = modBasicFileOperations.s_GetTextInMiddle(sJson, """counts"":{", """citation"":{")
        'Now extract its parts
        iMen = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sCounts, """mendeley"":", ",")))
        iCul = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sCounts, """citeulike"":", ",")))
        iCon = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sCounts, """connotea"":", ",")))
        'Blogs
        sTemp = modBasicFileOperations.s_GetTextInMiddle(sCounts, """blogs"":{", "}")
        iBlo = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sTemp, """unique_users_count"":", ",")))
        'News
        sTemp = modBasicFileOperations.s_GetTextInMiddle(sCounts, """news"":{", "}")
        iNew = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sTemp, """unique_users_count"":", ",")))
        'Reddit
        sTemp = modBasicFileOperations.s_GetTextInMiddle(sCounts, """reddit"":{", "}")
        iRed = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sTemp, """unique_users_count"":", ",")))
        'Google
        sTemp = modBasicFileOperations.s_GetTextInMiddle(sCounts, """googleplus"":{", "},")
        iGoo = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sTemp, """unique_users_count"":", ",")))
        'Twitter
        sTemp = modBasicFileOperations.s_GetTextInMiddle(sCounts, """twitter"":{", "}")
        iTwi = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sTemp, """unique_users_count"":", ",")))
        'Facebook
        sTemp = modBasicFileOperations.s_GetTextInMiddle(sCounts, """facebook"":{", "}")
        iFac = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sTemp, """unique_users_count"":", ",")))
        'Video
        sTemp = modBasicFileOperations.s_GetTextInMiddle(sCounts, """video"":{", "}")
        iVid = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sTemp, """unique_users_count"":", ",")))
        'Wikipedia
        sTemp = modBasicFileOperations.s_GetTextInMiddle(sCounts, """wikipedia"":{", "}")
        iWik = CInt(Val(modBasicFileOperations.s_GetTextInMiddle(sTemp, """unique_users_count"":", ",")))
        'Total
        sTemp = modBasicFileOperations.s_GetTextInMiddle(sCounts, """total"":{", "}")
        ' Removing the key text leaves the number at the front for Val, e.g. "posts_count":42,...
        ' becomes 42,... and Val gives 42.
        iTot = CInt(Val(sTemp.Replace("""posts_count"":", "")))

        'Now get the extra citation info needed for the mapping
        sCites = modBasicFileOperations.s_GetTextInMiddle(sJson, """citation"":{", """altmetric_score"":{")
        ' JSON escaped slashes are restored, e.g. 10.1000\/abc becomes 10.1000/abc.
        sDOI = modBasicFileOperations.s_GetTextInMiddle(sCites, """doi"":""", """,").Replace("\/", "/")
        sJournal = modBasicFileOperations.s_GetTextInMiddle(sCites, """journal"":""", """,").Replace("\/", "/")
        sPubDate = modBasicFileOperations.s_GetTextInMiddle(sCites, """pubdate"":""", """,")
        'Now remove the time part after the T
        iPos = sPubDate.IndexOf("T")
        If iPos > 0 Then sPubDate = sPubDate.Substring(0, iPos)
        sType = modBasicFileOperations.s_GetTextInMiddle(sCites, """type"":""", """")
        ' A list "A","B" becomes A|B and then |A|B|, so every entry, first and last included, sits
        ' between two bars; an empty list stays empty.
        sScopus = modBasicFileOperations.s_GetTextInMiddle(sCites, """scopus_subjects"":[""", """]").Replace(""",""", "|")
        If sScopus <> "" Then sScopus = "|" & sScopus & "|"
        'Now save the link between them
        swAltmetricsOut.WriteLine(iAltmetricID & vbTab & sDOI & vbTab & _
            sPubDate & vbTab & sJournal & vbTab & sType & vbTab & sScopus & vbTab & _
            iMen & vbTab & iCul & vbTab & iCon & vbTab & _
            iBlo & vbTab & iNew & vbTab & iGoo & vbTab & iTwi & vbTab & iFac & vbTab & _
            iVid & vbTab & iWik & vbTab & iTot)
    End Sub
    ''' <summary>
    ''' Writes the 58 column names: "query id" for the page number that
    ''' i_SaveAltmetricInfoForTimeFrameQuery writes first, then the 57 fields of
    ''' SaveAltmetricInfoForOneTitle in its order.
    ''' </summary>
    Public Sub WriteAltmetricInfoHeaders(ByRef swOut As System.IO.StreamWriter)
        swOut.Write("query id" & vbTab)
        swOut.Write("altmetric_id" & vbTab) '1
        swOut.Write("arxiv_id" & vbTab)
        swOut.Write("doi" & vbTab)
        swOut.Write("pmid" & vbTab)
        swOut.Write("nlmid" & vbTab)
        swOut.Write("ssrn" & vbTab)
        swOut.Write("url" & vbTab)
        swOut.Write("details_url" & vbTab)
        swOut.Write("cited_by_posts" & vbTab)
        swOut.Write("1d" & vbTab) '10
        swOut.Write("2d" & vbTab)
        swOut.Write("3d" & vbTab)
        swOut.Write("4d" & vbTab)
        swOut.Write("5d" & vbTab)
        swOut.Write("6d" & vbTab)
        swOut.Write("1w" & vbTab)
        swOut.Write("1m" & vbTab)
        swOut.Write("3m" & vbTab)
        swOut.Write("1y" & vbTab)
        swOut.Write("at" & vbTab) '20
        swOut.Write("added_on" & vbTab)
        swOut.Write("published_on" & vbTab)
        swOut.Write("title" & vbTab)
        swOut.Write("subjects" & vbTab)
        swOut.Write("tq" & vbTab)
        swOut.Write("journal" & vbTab)
        swOut.Write("score" & vbTab)
        swOut.Write("readers_mendeley" & vbTab)
        swOut.Write("readers_connotea" & vbTab)
        swOut.Write("readers_citeulike" & vbTab) '30
        swOut.Write("readers_count (total)" & vbTab)
        swOut.Write("cited_by_feeds_count (blogs)" & vbTab)
        swOut.Write("cited_by_msm_count (news)" & vbTab)
        swOut.Write("cited_by_tweeters_count" & vbTab)
        swOut.Write("cited_by_rdts_count (reddit)" & vbTab)
        swOut.Write("cited_by_fbwalls_count (Facebook wall links)" & vbTab)
        swOut.Write("cited_by_pinners_count (pinterest.com)" & vbTab)
        swOut.Write("cited_by_wikipedia_count" & vbTab)
        swOut.Write("cited_by_rh_count (reviews and highlights, e.g., F1000)" & vbTab)
        swOut.Write("cited_by_qs_count (questions)" & vbTab)
        swOut.Write("cited_by_gplus_count" & vbTab)
        swOut.Write("cited_by_accounts_count (cited by sum)" & vbTab)
        swOut.Write("cited_by_posts_count (cited by sum+)" & vbTab)
        swOut.Write("cohorts" & vbTab)
        swOut.Write("context_journal_count" & vbTab)
        swOut.Write("context_journal_rank" & vbTab)
        swOut.Write("context_journal_pct" & vbTab)
        swOut.Write("context_all_count" & vbTab)
        swOut.Write("context_all_rank" & vbTab)
        swOut.Write("context_all_pct" & vbTab)
        swOut.Write("altmetric_jid" & vbTab)
        swOut.Write("issns" & vbTab)
        swOut.Write("last_updated" & vbTab)
        swOut.Write("is_oa" & vbTab)
        swOut.Write("scopus_subjects" & vbTab)
        swOut.Write("schema" & vbTab)
        swOut.WriteLine("Other")
    End Sub
    Private Sub ExtractContextValues(ByRef sJsonValue As String, _
                                     ByRef context_journal_count As String, _
                                     ByRef context_journal_rank As String, _
                                     ByRef context_journal_pct As String, _
                                     ByRef context_all_count As String, _
                                     ByRef context_all_rank As String, _
                                     ByRef context_all_pct As String)
        ' Starts at 0 because GetNextValue hands over nested objects without their outer braces.
        Dim iStart As Integer = 0
        Dim sName As String
        Dim sValue As String
        GetNextDataPair(sJsonValue, iStart, sName, sValue)
        ' Values here are objects, so GetNextValue leaves iStart just past their closing brace and
        ' above 0 while pairs remain.
        Do While iStart > 0
            Select Case sName
                Case "journal"
                    ' The same routine serves both sub-objects; only the variables passed ByRef
                    ' differ.
                    ExtractContextJournalValues(sValue, context_journal_count, context_journal_rank, context_journal_pct)
                Case "all"
                    ExtractContextJournalValues(sValue, context_all_count, context_all_rank, context_all_pct)
            End Select
            GetNextDataPair(sJsonValue, iStart, sName, sValue)
        Loop
    End Sub
    Private Sub ExtractContextJournalValues(ByRef sJsonValue As String, _
                                         ByRef count As String, _
                                         ByRef rank As String, _
                                         ByRef pct As String)
        Dim iStart As Integer = 0
        Dim sName As String
        Dim sValue As String
        GetNextDataPair(sJsonValue, iStart, sName, sValue)
        ' OrElse keeps a last bare value that ran to the end of the text, e.g.
        ' "count":10,"rank":3,"pct":40 still stores pct 40 although iStart is -1 after reading it.
        Do While iStart > 0 OrElse sName <> ""
            Select Case sName
                Case "count"
                    count = sValue
                Case "rank"
                    rank = sValue
                Case "pct"
                    pct = sValue
            End Select
            If iStart < 0 Then Exit Do
            GetNextDataPair(sJsonValue, iStart, sName, sValue)
        Loop
    End Sub
    Private Sub ExtractReaderValues(ByRef sJsonValue As String, _
                                    ByRef readers_mendeley As String, _
                                    ByRef readers_connotea As String, _
                                    ByRef readers_citeulike As String)
        Dim iStart As Integer
        Dim sName As String
        Dim sValue As String
        ' iStart starts at 0 by default, and the loop runs until GetNextDataPair sets it to -1.
        Do While iStart >= 0
            GetNextDataPair(sJsonValue, iStart, sName, sValue)
            Select Case sName
                Case "mendeley"
                    readers_mendeley = sValue
                Case "connotea"
                    readers_connotea = sValue
                Case "citeulike"
                    readers_citeulike = sValue
            End Select
        Loop
    End Sub
    Private Sub ExtractHistoryValues(ByRef sJsonValue As String, _
                                     ByRef s1d As String, _
                                     ByRef s2d As String, _
                                     ByRef s3d As String, _
                                     ByRef s4d As String, _
                                     ByRef s5d As String, _
                                     ByRef s6d As String, _
                                     ByRef s1w As String, _
                                     ByRef s1m As String, _
                                     ByRef s3m As String, _
                                     ByRef s1y As String, _
                                     ByRef sAt As String)
        Dim iStart As Integer
        Dim sName As String
        Dim sValue As String
        ' Same pattern as ExtractReaderValues: names not listed are skipped, and each matching key
        ' overwrites its variable.
        Do While iStart >= 0
            GetNextDataPair(sJsonValue, iStart, sName, sValue)
            Select Case sName
                Case "1d"
                    s1d = sValue
                Case "2d"
                    s2d = sValue
                Case "3d"
                    s3d = sValue
                Case "4d"
                    s4d = sValue
                Case "5d"
                    s5d = sValue
                Case "6d"
                    s6d = sValue
                Case "1w"
                    s1w = sValue
                Case "1m"
                    s1m = sValue
                Case "3m"
                    s3m = sValue
                Case "1y"
                    s1y = sValue
                Case "at"
                    sAt = sValue
            End Select
        Loop
    End Sub

    Public Function s_GetValueForQuotedNameQuotedValuePair(ByRef sJson As String, _
                                              ByVal sName As String, ByVal iStartPos As Integer) As String
        'Parses a String value for a name value pair like this:
        '"name":"value"
        '
        'Starts looking from iStartPos
        '
        Dim iStart As Integer
        Dim iEnd As Integer
        'Check the position is not within 3 chars of the end
        If iStartPos >= sJson.Length - 3 Then
            Return ""
        End If
        'Search for the name
        sName = """" & sName & """"
        iStart = sJson.IndexOf(sName, iStartPos)
        If iStart < 0 Then
            Return ""
        End If
        'Search for the first " after the name
        iStart = sJson.IndexOf("""", iStart + sName.Length) + 1
        ' IndexOf gives -1 when no quote follows, so adding 1 gives 0, which the test treats as
        ' not found.
        If iStart <= 0 OrElse iStart > sJson.Length - 3 Then
            Return ""
        End If
        'Search for the second ".
        iEnd = sJson.IndexOf("""", iStart)
        If iEnd < 0 Then
            Return ""
        End If

        ' Example "doi":"10.1/x" from 0: the name ends at 5, the next quote is at 6, the value
        ' starts at 7, the closing quote is at 13, and the result is 10.1/x.
        Return sJson.Substring(iStart, iEnd - iStart)

    End Function
    Public Function s_GetValueForQuotedNameSquareBracketValuePair(ByRef sJson As String, _
                                              ByVal sName As String, ByVal iStartPos As Integer) As String
        'Parses a String value for a name value pair like this:
        '"name"[value]
        'Where value can have quotes or not
        'Starts looking from iStartPos
        Dim iStart As Integer
        Dim iEnd As Integer
        'Check the position is not within 3 chars of the end
        If iStartPos >= sJson.Length - 3 Then
            Return ""
        End If
        'Search for the name
        sName = """" & sName & """"
        iStart = sJson.IndexOf(sName, iStartPos)
        If iStart < 0 Then
            Return ""
        End If
        'Search for the first [ after 
        iStart = sJson.IndexOf("[", iStart + sName.Length) + 1
        If iStart <= 0 OrElse iStart > sJson.Length - 3 Then
            Return ""
        End If
        'Search for the next ].
        iEnd = sJson.IndexOf("]", iStart)
        If iEnd < 0 Then
            Return ""
        End If

        Return sJson.Substring(iStart, iEnd - iStart)

    End Function
    Public Function s_GetValueForQuotedNameUnquotedValuePair(ByRef sJson As String, _
                                              ByVal sName As String, ByVal iStartPos As Integer) As String
        'Parses a String value for a name value pair like this:
        '"name:value
        'Where value can have quotes or not
        'Starts looking from iStartPos
        Dim iStart As Integer
        Dim iEndComma As Integer
        Dim iEndSpace As Integer
        'Check the position is not within 3 chars of the end
        If iStartPos >= sJson.Length - 3 Then
            Return ""
        End If
        'Search for the name
        sName = """" & sName & """"
        iStart = sJson.IndexOf(sName, iStartPos)
        If iStart < 0 Then
            Return ""
        End If
        'Search for the first : after 
        iStart = sJson.IndexOf(":", iStart + sName.Length) + 1
        If iStart <= 0 OrElse iStart > sJson.Length - 3 Then
            Return ""
        End If
        'Search for the next end.
        iEndComma = sJson.IndexOf(",", iStart)
        ' The space search starts one character past the colon, so a single space right after it
        ' is not taken as the end and stays in the value, e.g. "n": 5, gives " 5".
        iEndSpace = sJson.IndexOf(" ", iStart + 1)
        If iEndComma < 0 AndAlso iEndSpace < 0 Then
            ' A value with neither a comma nor a space after it, such as one at the very end of
            ' the text, gives "".
            Return ""
        ElseIf iEndComma < 0 Then
            Return sJson.Substring(iStart, iEndSpace - iStart)
        ElseIf iEndSpace < 0 Then
            Return sJson.Substring(iStart, iEndComma - iStart)
        ElseIf iEndComma < iEndSpace Then
            Return sJson.Substring(iStart, iEndComma - iStart)
        Else
            Return sJson.Substring(iStart, iEndSpace - iStart)
        End If

    End Function
    ''' <summary>
    ''' On return iStart is just past the value, or -1 when no more can be read. An empty sName
    ''' means nothing was read, except that a bare value running to the end sets iStart to -1 with
    ''' the name still set.
    ''' </summary>
    Public Sub GetNextDataPair(ByRef sJSON As String, ByRef iStart As Integer, _
                               ByRef sName As String, ByRef sValue As String)
        Dim iMaxLen As Integer = sJSON.Length
        sName = ""
        sValue = ""
        GetNextName(sJSON, iStart, sName)
        If sName = "" OrElse iStart >= iMaxLen Then
            iStart = -1
            sName = ""
            Return
        End If
        ' GetNextName leaves iStart after a quoted name's closing quote, or just before a bare
        ' name's colon, so this search finds the colon in both cases.
        iStart = sJSON.IndexOf(":", iStart)
        If iStart < 0 Then
            sName = ""
            Return
        Else
            iStart = iStart + 1
        End If
        ' A colon as the last character leaves no room for a value, so it is treated as the end.
        If iStart >= iMaxLen Then
            iStart = -1
            sName = ""
            Return
        End If
        GetNextValue(sJSON, iStart, sValue)
    End Sub
    Private Sub GetNextName(ByRef sJSON As String, ByRef iStart As Integer, _
                            ByRef sName As String)
        Dim i As Integer
        Dim iMaxLen As Integer = sJSON.Length
        Dim iFirstChar As Integer
        Dim bQuoted As Boolean = False
        'Find the first non space or CR or LF or Tab
        For i = iStart To iMaxLen - 1
            Select Case sJSON.Substring(i, 1)
                Case " ", vbCr, vbLf, vbTab, ","
                    iStart += 1
                Case """"
                    'Get the next character
                    bQuoted = True
                    iStart += 1
                    Exit For
                Case Else
                    Exit For
            End Select
        Next i
        iFirstChar = iStart
        ' Nothing but separators was left, so sName stays "" and the caller treats this as the
        ' end.
        If iStart >= iMaxLen Then
            Return
        End If
        If bQuoted Then
            ' Quoted names end at the next quote, and iStart moves past it.
            iStart = sJSON.IndexOf("""", iStart)
            If iStart > 0 Then
                sName = sJSON.Substring(iFirstChar, iStart - iFirstChar)
                iStart = iStart + 1
            End If
        Else
            'Find the next : after here
            iStart = sJSON.IndexOf(":", iStart)
            If iStart > 0 Then
                'Assume no quotes
                sName = sJSON.Substring(iFirstChar, iStart - iFirstChar).Trim
                iStart = iStart - 1
            End If
        End If

    End Sub
    Private Sub GetNextValue(ByRef sJSON As String, ByRef iStart As Integer, _
                             ByRef sValue As String)
        Dim i As Integer
        Dim iMaxLen As Integer = sJSON.Length
        Dim iFirstChar As Integer
        Dim bQuoteStart As Boolean = False
        Dim bArrayStart As Boolean = False
        Dim bJSONStart As Boolean = False

        'Find the first non space or CR or LF or Tab
        Do While iStart < iMaxLen
            Select Case sJSON.Substring(iStart, 1)
                Case " ", vbCr, vbLf, vbTab
                    iStart += 1
                Case """"
                    'Get the next character
                    bQuoteStart = True
                    iStart += 1
                    Exit Do
                Case "["
                    bArrayStart = True
                    iStart = iStart + 1
                    Exit Do
                Case "{"
                    bJSONStart = True
                    iStart += 1
                    Exit Do
                Case Else
                    Exit Do
            End Select
        Loop
        iFirstChar = iStart
        If iStart >= iMaxLen Then
            Return
        End If
        'Process quoted strings
        If bQuoteStart Then
            ' Quoted values end at the next quote with no escape handling.
            iStart = sJSON.IndexOf("""", iStart)
            If iStart > 0 Then
                sValue = sJSON.Substring(iFirstChar, iStart - iFirstChar)
                iStart = iStart + 1
            End If
            Return
        End If
        'Process array start
        If bArrayStart Then
            ' The array's matching "]" is found with nesting and quotes taken into account; the
            ' value excludes both brackets, e.g. [1,[2]], gives 1,[2].
            iStart = i_GetPositionOfContentEnd(sJSON, iStart, "[", "]")
            If iStart >= 0 Then
                sValue = sJSON.Substring(iFirstChar, iStart - iFirstChar)
                iStart = iStart + 1
            End If
            Return
        End If
        'Process JSON start
        If bJSONStart Then
            ' Objects work the same way, so nested values reach their Extract*Values helper
            ' without braces.
            iStart = i_GetPositionOfContentEnd(sJSON, iStart, "{", "}")
            If iStart >= 0 Then
                sValue = sJSON.Substring(iFirstChar, iStart - iFirstChar)
                iStart = iStart + 1
            End If
            Return
        End If
        'Find the value up to the next comma or white space
        For i = iStart To iMaxLen - 1
            Select Case sJSON.Substring(i, 1)

                Case " ", vbCr, vbLf, vbTab, ","
                    sValue = sJSON.Substring(iFirstChar, i - iFirstChar)
                    iStart = i + 1
                    Exit Sub
            End Select
        Next i
        ' A bare value that runs to the end of the text is taken whole, and iStart -1 tells
        ' callers no more pairs follow.
        sValue = sJSON.Substring(iFirstChar)
        iStart = -1
    End Sub
    Public Function i_GetPositionOfContentEnd(ByRef sJSON As String, _
                                              ByVal iContentStart As Integer, _
                                              ByRef sLeftBracket As String, _
                                              ByRef sRightBracket As String) As Integer
        'Takes JSON or XML content and finds the position of the next occurence of sRightBracket
        'At the same level of nesting of sLeftBracket
        '
        'Taking into account quotes and escapes
        'Ignores brackets in quotes or that are escaped
        Dim iCharPos As Integer = iContentStart
        ' The level starts at 1, so iContentStart must be just past the opening bracket.
        Dim iLevel As Integer = 1
        Dim iMaxLen As Integer = sJSON.Length
        Dim bQuotes As Boolean
        ' When the bracket is itself a quote, quote tracking is off so the bracket is not treated
        ' as the start of a string.
        If sLeftBracket = """" Then
            bQuotes = True
        Else
            bQuotes = False
        End If
        Dim bInQuotes As Boolean
        Dim bHadBackslash As Boolean = False
        Dim bJustHadBackslash As Boolean
        Dim sChar As String
        While iCharPos < iMaxLen
            ' bHadBackslash says whether the previous character was an escaping backslash, so a
            ' backslash marks only the one character after it and an escaped one marks none.
            bHadBackslash = bJustHadBackslash
            bJustHadBackslash = False
            sChar = sJSON.Substring(iCharPos, 1)
            Select Case sChar
                ' The right bracket is tested before the left, so when both are the same character
                ' each occurrence closes a level.
                Case sRightBracket
                    If Not bInQuotes And Not bHadBackslash Then
                        iLevel = iLevel - 1
                    End If
                    ' Example: in {"a":{"b":"}"}} started at 1, the inner "{" raises the level to
                    ' 2, the quoted "}" is skipped, and the last two braces give 1 and then 0, so
                    ' 14 is returned.
                    If iLevel = 0 Then
                        'Found it - return
                        Return iCharPos
                    End If
                Case sLeftBracket
                    If Not bInQuotes And Not bHadBackslash Then
                        iLevel = iLevel + 1
                    End If
                Case """"
                    'A quote
                    If Not bQuotes And Not bHadBackslash Then
                        bInQuotes = Not bInQuotes
                    End If
                Case "\"
                    'a backslash
                    bJustHadBackslash = Not bHadBackslash
            End Select
            iCharPos += 1
        End While

        ' -1 means the bracket is never closed.
        Return -1

    End Function

    ''' <summary>
    ''' Returns the value of the first "name" found between iFrom and iTo: the text of a quoted value,
    ''' or a bare value (number, true, false) up to the next comma, brace or white space. Returns ""
    ''' when the name is not there.
    ''' </summary>
    Public Function s_GetJsonValue(ByRef sJson As String, ByVal sName As String, ByVal iFrom As Integer, ByVal iTo As Integer) As String
        Dim iStart As Integer
        Dim iEnd As Integer
        If sJson Is Nothing OrElse iFrom < 0 OrElse iFrom >= sJson.Length Then Return ""
        ' Clamping iTo keeps the search count below within the string.
        If iTo > sJson.Length Then iTo = sJson.Length
        ' The count limits the search, so the whole quoted name must lie between iFrom and iTo.
        iStart = sJson.IndexOf("""" & sName & """", iFrom, iTo - iFrom)
        If iStart < 0 Then Return ""
        ' The colon search is not bounded, so its result is checked against iTo on the next line.
        iStart = sJson.IndexOf(":", iStart + sName.Length + 2)
        If iStart < 0 OrElse iStart >= iTo Then Return ""
        iStart += 1
        Do While iStart < iTo AndAlso Char.IsWhiteSpace(sJson(iStart))
            iStart += 1
        Loop
        If iStart >= iTo Then Return ""
        ' Quoted values end at the next quote; escapes are not decoded.
        If sJson(iStart) = """"c Then
            iEnd = sJson.IndexOf("""", iStart + 1)
            If iEnd < 0 Then Return ""
            Return sJson.Substring(iStart + 1, iEnd - iStart - 1)
        End If
        ' Example "n": 12} gives 12. If no end character is found, or one lies past iTo, the value
        ' ends at iTo.
        iEnd = sJson.IndexOfAny(New Char() {","c, "}"c, "]"c, " "c, ControlChars.Cr, ControlChars.Lf}, iStart)
        If iEnd < 0 OrElse iEnd > iTo Then iEnd = iTo
        Return sJson.Substring(iStart, iEnd - iStart)
    End Function

    ''' <summary>
    ''' Parses JSON text into nested Dictionary(Of String, Object) for objects, List(Of Object) for
    ''' arrays, String for strings, Boolean, and Nothing for null. Numbers are kept as their text so
    ''' that long IDs stay exact (read them with Val). Throws on text that is not JSON.
    ''' </summary>
    Public Function o_ParseJson(ByVal sJson As String) As Object
        Dim iPos As Integer = 0
        ' Only the first value is parsed; any text after it is not checked.
        Return o_ParseJsonValue(sJson, iPos)
    End Function

    Private Function o_ParseJsonValue(ByRef sJson As String, ByRef iPos As Integer) As Object
        ' SkipJsonWhiteSpace throws at the end of the text, so the indexing that follows is always
        ' in range.
        SkipJsonWhiteSpace(sJson, iPos)
        Select Case sJson(iPos)
            Case "{"c
                Dim dObject As New Dictionary(Of String, Object)
                iPos += 1
                SkipJsonWhiteSpace(sJson, iPos)
                ' An empty object is returned at once, so the pair loop can always expect a name.
                If sJson(iPos) = "}"c Then
                    iPos += 1
                    Return dObject
                End If
                Do
                    SkipJsonWhiteSpace(sJson, iPos)
                    Dim sName As String = s_ParseJsonString(sJson, iPos)
                    SkipJsonWhiteSpace(sJson, iPos)
                    If sJson(iPos) <> ":"c Then Throw New FormatException("JSON: colon expected at " & iPos)
                    iPos += 1
                    ' A repeated name replaces its earlier value, because the dictionary indexer
                    ' overwrites.
                    dObject(sName) = o_ParseJsonValue(sJson, iPos)
                    SkipJsonWhiteSpace(sJson, iPos)
                    ' The position moves past the separator before it is tested, so on "}" the
                    ' caller resumes just after the brace.
                    iPos += 1
                    If sJson(iPos - 1) = "}"c Then Return dObject
                    If sJson(iPos - 1) <> ","c Then Throw New FormatException("JSON: comma expected at " & iPos)
                Loop
            Case "["c
                Dim lArray As New List(Of Object)
                iPos += 1
                SkipJsonWhiteSpace(sJson, iPos)
                If sJson(iPos) = "]"c Then
                    iPos += 1
                    Return lArray
                End If
                Do
                    lArray.Add(o_ParseJsonValue(sJson, iPos))
                    SkipJsonWhiteSpace(sJson, iPos)
                    iPos += 1
                    If sJson(iPos - 1) = "]"c Then Return lArray
                    If sJson(iPos - 1) <> ","c Then Throw New FormatException("JSON: comma expected at " & iPos)
                Loop
            Case """"c
                Return s_ParseJsonString(sJson, iPos)
            Case Else
                Dim iStart As Integer = iPos
                ' Scans characters that can occur in numbers or in true, false and null; the
                ' scanned text is then sorted by the Select below.
                Do While iPos < sJson.Length AndAlso "+-.0123456789eEtrufalsn".IndexOf(sJson(iPos)) >= 0
                    iPos += 1
                Loop
                Dim sBare As String = sJson.Substring(iStart, iPos - iStart)
                Select Case sBare
                    Case "true" : Return True
                    Case "false" : Return False
                    Case "null" : Return Nothing
                    ' An empty scan means the character cannot start a value, e.g. a "}" where a
                    ' value was expected.
                    Case "" : Throw New FormatException("JSON: value expected at " & iPos)
                End Select
                ' Numbers come back as their text, e.g. 12345678901234567890 keeps all its digits.
                Return sBare
        End Select
    End Function

    Private Sub SkipJsonWhiteSpace(ByRef sJson As String, ByRef iPos As Integer)
        Do While iPos < sJson.Length AndAlso Char.IsWhiteSpace(sJson(iPos))
            iPos += 1
        Loop
        ' Throwing here, rather than returning, means an unclosed object or array fails instead of
        ' reading past the end.
        If iPos >= sJson.Length Then Throw New FormatException("JSON: unexpected end")
    End Sub

    Private Function s_ParseJsonString(ByRef sJson As String, ByRef iPos As Integer) As String
        Dim sb As New StringBuilder
        If sJson(iPos) <> """"c Then Throw New FormatException("JSON: string expected at " & iPos)
        iPos += 1
        ' An unterminated string indexes past the end and throws IndexOutOfRangeException.
        Do While sJson(iPos) <> """"c
            If sJson(iPos) = "\"c Then
                iPos += 1
                Select Case sJson(iPos)
                    Case "n"c : sb.Append(vbLf)
                    Case "r"c : sb.Append(vbCr)
                    Case "t"c : sb.Append(vbTab)
                    Case "b"c : sb.Append(ChrW(8))
                    Case "f"c : sb.Append(ChrW(12))
                    Case "u"c
                        sb.Append(ChrW(Convert.ToInt32(sJson.Substring(iPos + 1, 4), 16)))
                        iPos += 4
                    ' Covers \", \\ and \/, which stand for the character itself.
                    Case Else : sb.Append(sJson(iPos))
                End Select
            Else
                sb.Append(sJson(iPos))
            End If
            iPos += 1
        Loop
        ' Steps past the closing quote for the caller.
        iPos += 1
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Follows a dotted path such as "meta.next_token" through parsed JSON objects, returning Nothing
    ''' where any step is missing.
    ''' </summary>
    Public Function o_JsonMember(ByVal oJson As Object, ByVal sPath As String) As Object
        ' Each dotted part is one dictionary key, e.g. meta.next_token on
        ' {"meta":{"next_token":"x"}} gives x. A list or plain value along the path gives Nothing.
        For Each sName As String In sPath.Split("."c)
            Dim dObject As Dictionary(Of String, Object) = TryCast(oJson, Dictionary(Of String, Object))
            If dObject Is Nothing OrElse Not dObject.ContainsKey(sName) Then Return Nothing
            oJson = dObject(sName)
        Next
        Return oJson
    End Function

    ''' <summary>
    ''' The text at a dotted path of parsed JSON ("" when missing or null; booleans as true/false).
    ''' </summary>
    Public Function s_JsonText(ByVal oJson As Object, ByVal sPath As String) As String
        Dim oValue As Object = o_JsonMember(oJson, sPath)
        If oValue Is Nothing Then Return ""
        ' Boolean.ToString would give True or False; JSON's lower-case spelling is returned
        ' instead.
        If TypeOf oValue Is Boolean Then Return If(CBool(oValue), "true", "false")
        ' Numbers are stored as strings, so their original text comes back unchanged.
        Return oValue.ToString
    End Function

    ''' <summary>
    ''' The list at a dotted path of parsed JSON, or an empty list when it is missing.
    ''' </summary>
    Public Function l_JsonList(ByVal oJson As Object, ByVal sPath As String) As List(Of Object)
        Dim lList As List(Of Object) = TryCast(o_JsonMember(oJson, sPath), List(Of Object))
        ' A new empty list is returned each time when the path is missing, so adding to it does
        ' not change the parsed tree.
        If lList Is Nothing Then Return New List(Of Object)
        Return lList
    End Function
End Module
