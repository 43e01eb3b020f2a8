' Cleans up candidate journal names taken from free text, extracts capitalised noun phrases from
' word arrays, finds the text line, HTML paragraph or http(s) URL around a character position, and
' runs a few tab-separated and line-oriented file jobs. RationaliseJournalName first splits the
' name into words and blanks lowercase words at both ends, rebuilding the string with
' s_MakePhraseFromTerms. It then applies a fixed sequence of prefix cuts, honorific cuts and
' whole-name blanking, so each rule sees the output of the ones before it and reordering changes
' results. The position helpers all search backward and forward from iPos for a delimiter, return
' the text in between, and report the offset of iPos within it through a ByRef argument. The file
' routines use Visual Basic file numbers from FreeFile or .NET readers, and CopyFile1ColumnToFile2
' reads its two sources in lockstep, one line from each per pass.
Imports System.IO

Partial Module modBasicFileOperations

    ' just applies various rules to make the form of a name to put in as a data entry more uniform
    Public Sub RationaliseJournalName(ByRef sJournalName As String, Optional ByVal bTruncateAtInitialInThe As Boolean = True)

        ' Used near the end to strip date phrases such as " in March", "Monday in the " and
        ' "March's " from the name.
        Dim sDaysOfWeek() As String = {"Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday"}
        Dim sMonth() As String = {"January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December"}
        Dim i, j As Integer
        Dim sSearch As String
        Dim sTemp() As String
        Dim bShortened As Boolean
        Dim iPos As Integer

        ' An empty name is returned unchanged, so the Split and Substring calls below never see an
        ' empty input string.
        If sJournalName = "" Then Exit Sub
        ' Only the HTML ampersand entity is decoded, so the later " & " rule also catches names
        ' that arrived HTML-encoded.
        sJournalName = sJournalName.Replace("&amp;", "&")

        ' The split is on single spaces, so consecutive spaces give empty entries; both trimming
        ' loops skip those entries rather than treating them as words.
        sTemp = sJournalName.Split(" ")

        ' Records whether any word was blanked, so the name is only rebuilt from the array when
        ' something actually changed.
        bShortened = False


        ' NOW REMOVE SHORT WORDS FROM THE START AND END

        For i = 0 To UBound(sTemp)

            ' remove lone words
            If sTemp(i) <> "" Then

                ' A word counts as capitalised when its first character equals its own uppercase
                ' form, so words starting with digits or punctuation also stop the scan. For
                ' example, "reported in the Lancet today" has "reported", "in" and "the" blanked,
                ' and the scan stops at "Lancet".
                If sTemp(i).Substring(0, 1) = sTemp(i).Substring(0, 1).ToUpper Then
                    If sTemp(i) = "I" Then
                        sTemp(i) = ""
                        bShortened = True
                    Else
                        Exit For
                    End If
                Else
                    sTemp(i) = ""
                    bShortened = True

                End If

            End If
        Next

        ' The same test runs from the last word backwards, so trailing lowercase words are
        ' blanked. In the example above, "today" goes and the scan stops at "Lancet", leaving only
        ' that word.
        For i = UBound(sTemp) To 0 Step -1
            ' remove lone words
            If sTemp(i) <> "" Then

                If sTemp(i).Substring(0, 1) = sTemp(i).Substring(0, 1).ToUpper Then
                    If sTemp(i) = "I" Then
                        sTemp(i) = ""
                        bShortened = True
                    Else
                        Exit For
                    End If
                Else
                    sTemp(i) = ""
                    bShortened = True
                End If

            End If

        Next

        ' remove lone words
        If sTemp(0) = "A" Then
            ' Only slot 0 is checked, so "A" is removed only when it is literally the first word.
            ' A capitalised "A" stops the forward loop, so it survives that loop and is handled
            ' here.
            sTemp(0) = ""
            bShortened = True
        End If


        If bShortened = True Then
            ' The join keeps a spacer for every blanked slot, so {"", "", "Lancet"} becomes "
            ' Lancet" before s_StripMultipleSpaces is applied to it.
            sJournalName = s_MakePhraseFromTerms(sTemp, " ")
            sJournalName = s_StripMultipleSpaces(sJournalName)
        End If

        ' Everything up to the end of this block is skipped for an empty name; the ampersand and
        ' bracket rules after the block still run on every input.
        If sJournalName <> "" Then
            ' Each label is searched anywhere in the name, and everything up to and including its
            ' first occurrence is dropped. "Sources: " is not a substring of "Source: ", so each
            ' label needs its own search.
            sSearch = "Abstract: "
            i = sJournalName.IndexOf(sSearch)
            If i >= 0 Then
                sJournalName = sJournalName.Substring(i + sSearch.Length)
            End If
            sSearch = "Source: "
            i = sJournalName.IndexOf(sSearch)
            If i >= 0 Then
                sJournalName = sJournalName.Substring(i + sSearch.Length)
            End If
            sSearch = "Sources: "
            i = sJournalName.IndexOf(sSearch)
            If i >= 0 Then
                sJournalName = sJournalName.Substring(i + sSearch.Length)
            End If
            sSearch = "Sources- "
            i = sJournalName.IndexOf(sSearch)
            If i >= 0 Then
                sJournalName = sJournalName.Substring(i + sSearch.Length)
            End If

            ' if the string an honorific, cut off after that
            sSearch = " Dr "
            ' Keeps only the text before the first honorific, so "Nature Prof Jones" becomes
            ' "Nature". The search strings have a space on each side, so an honorific at the very
            ' start or end of the name is not matched.
            i = sJournalName.IndexOf(sSearch)
            If i > 0 Then sJournalName = sJournalName.Substring(0, i)
            sSearch = " Doctor "
            i = sJournalName.IndexOf(sSearch)
            If i > 0 Then sJournalName = sJournalName.Substring(0, i)
            sSearch = " Prof "
            i = sJournalName.IndexOf(sSearch)
            If i > 0 Then sJournalName = sJournalName.Substring(0, i)
            sSearch = " Sir "
            i = sJournalName.IndexOf(sSearch)
            If i > 0 Then sJournalName = sJournalName.Substring(0, i)
            sSearch = " Professor "
            i = sJournalName.IndexOf(sSearch)
            If i > 0 Then sJournalName = sJournalName.Substring(0, i)

            ' remove leading and trailing punctuation
            sJournalName = sJournalName.Trim
            ' Each Trim removes every run of that one character from both ends, but the characters
            ' are handled one at a time in this order. So "Nature.," becomes "Nature.", because
            ' the full stop is not at the end when it is trimmed.
            If sJournalName.IndexOf(".") >= 0 Then sJournalName = sJournalName.Trim(".")
            If sJournalName.IndexOf(",") >= 0 Then sJournalName = sJournalName.Trim(",")
            If sJournalName.IndexOf(":") >= 0 Then sJournalName = sJournalName.Trim(":")
            If sJournalName.IndexOf(";") >= 0 Then sJournalName = sJournalName.Trim(";")


            ' if it seems to be about something else (e.g. an invitation to join) just delete it!
            If sJournalName.IndexOf("RELATED INTERNET") >= 0 Then sJournalName = ""
            If sJournalName.IndexOf("RELATED BBC") >= 0 Then sJournalName = ""
            If sJournalName.IndexOf("RELATED LINKS") >= 0 Then sJournalName = ""

            ' The " the " check only gates this group. Inside it, "And the " is removed only at
            ' position 0, while the other phrases cut at any position.
            If sJournalName.IndexOf(" the ") >= 0 Then
                sSearch = "Although the "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If
                sSearch = "And the "
                If sJournalName.IndexOf(sSearch) = 0 Then
                    sJournalName = sJournalName.Remove(0, sSearch.Length)
                End If

                sSearch = "Editor of the "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

                sSearch = "However the "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

            End If

            ' remove initial phrases if truncating
            If bTruncateAtInitialInThe = True Then

                ' Drops everything through the first " in the ", provided it is not at position 0
                ' and at least two characters follow. For example, "Writing in the Lancet" (length
                ' 21) gives iPos 7, which is below 12, so Substring(15) returns "Lancet".
                iPos = sJournalName.IndexOf(" in the ")
                If iPos > 0 AndAlso iPos < sJournalName.Length - 9 Then sJournalName = sJournalName.Substring(iPos + 8)

            Else

                ' When not truncating, only these listed lead-in phrases are cut. "Research in the
                ' " is removed only when it starts the name.
                sSearch = "But in the "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

                sSearch = "Identified in the "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

                sSearch = "Published in the "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

                sSearch = "Research in the "
                If sJournalName.IndexOf(sSearch) = 0 Then
                    sJournalName = sJournalName.Remove(0, sSearch.Length)
                End If

                sSearch = "Reporting in the "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

                sSearch = "Writing in the "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

            End If

            ' This group runs in both modes, after the " in the " rules. So a name such as
            ' "Published in the Lancet" has already been reduced to "Lancet" and is not matched
            ' here.
            If sJournalName.IndexOf(" in ") >= 0 Then

                sSearch = "But in "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

                sSearch = "Identified in "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

                sSearch = "Published in "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

                sSearch = "Reporting in "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

                sSearch = "Writing in "
                i = sJournalName.IndexOf(sSearch)
                If i >= 0 Then
                    sJournalName = sJournalName.Substring(i + sSearch.Length)
                End If

            End If

            ' The article prefixes below are each removed at most once, in this order. So "In the
            ' The Lancet" loses "In the " and then "The ", ending as "Lancet".
            sSearch = "When the "
            i = sJournalName.IndexOf(sSearch)
            If i >= 0 Then
                sJournalName = sJournalName.Substring(i + sSearch.Length)
            End If

            sSearch = "In the "
            If sJournalName.IndexOf(sSearch) = 0 Then
                sJournalName = sJournalName.Remove(0, sSearch.Length)
            End If

            sSearch = "In "
            If sJournalName.IndexOf(sSearch) = 0 Then
                sJournalName = sJournalName.Remove(0, sSearch.Length)
            End If

            sSearch = "The "
            If sJournalName.IndexOf(sSearch) = 0 Then
                sJournalName = sJournalName.Remove(0, sSearch.Length)
            End If

            sSearch = "THE "
            If sJournalName.IndexOf(sSearch) = 0 Then
                sJournalName = sJournalName.Remove(0, sSearch.Length)
            End If

            sSearch = "the "
            If sJournalName.IndexOf(sSearch) = 0 Then
                sJournalName = sJournalName.Remove(0, sSearch.Length)
            End If

            sSearch = "Both the "
            If sJournalName.IndexOf(sSearch) = 0 Then
                sJournalName = sJournalName.Remove(0, sSearch.Length)
            End If

            ' A name reduced to a single filler or place word is treated as no name at all.
            If sJournalName = "Writing" Then sJournalName = ""

            If sJournalName = "In" Then sJournalName = ""
            If sJournalName = "The" Then sJournalName = ""
            If sJournalName = "UK" Then sJournalName = ""
            If sJournalName = "USA" Then sJournalName = ""
            If sJournalName = "Journal" Then sJournalName = ""


            ' A matched date phrase is replaced by one space and no trim follows. For example,
            ' "Lancet in March" ends as "Lancet " with the trailing space kept.
            If sJournalName.IndexOf(" in ") >= 0 Then
                For j = 0 To 11
                    sSearch = " in " & sMonth(j)
                    If sJournalName.IndexOf(sSearch) >= 0 Then
                        sJournalName = sJournalName.Replace(sSearch, " ")
                    End If
                    sSearch = sMonth(j) & " in the "
                    If sJournalName.IndexOf(sSearch) >= 0 Then
                        sJournalName = sJournalName.Replace(sSearch, " ")
                    End If

                    sSearch = sMonth(j) & " in "
                    If sJournalName.IndexOf(sSearch) >= 0 Then
                        sJournalName = sJournalName.Replace(sSearch, " ")
                    End If

                Next
                ' Days of the week are only matched when followed by " in the " or " in ", not
                ' when preceded by " in ".
                For i = 0 To 6
                    sSearch = sDaysOfWeek(i) & " in the "
                    If sJournalName.IndexOf(sSearch) >= 0 Then
                        sJournalName = sJournalName.Replace(sSearch, " ")
                    End If

                    sSearch = sDaysOfWeek(i) & " in "
                    If sJournalName.IndexOf(sSearch) >= 0 Then
                        sJournalName = sJournalName.Replace(sSearch, " ")
                    End If

                Next
            End If

            ' Only runs when the name starts with "In ". "In " plus a month is then removed
            ' wherever it occurs, with nothing put in its place.
            If sJournalName.IndexOf("In ") = 0 Then
                For j = 0 To 11
                    sSearch = "In " & sMonth(j)
                    If sJournalName.IndexOf(sSearch) >= 0 Then
                        sJournalName = sJournalName.Replace(sSearch, "")
                    End If
                Next

            End If


            ' if the journal name occurs as a possesive, remove this (probably correct)
            If sJournalName.IndexOf("'") >= 0 Then
                ' Any apostrophe enables this group, but each possessive prefix is removed only
                ' when it starts the name.
                sSearch = "BMJ's "
                If sJournalName.IndexOf(sSearch) = 0 Then
                    sJournalName = sJournalName.Remove(0, sSearch.Length)
                End If
                sSearch = "BMC's "
                If sJournalName.IndexOf(sSearch) = 0 Then
                    sJournalName = sJournalName.Remove(0, sSearch.Length)
                End If
                sSearch = "UK's "
                If sJournalName.IndexOf(sSearch) = 0 Then
                    sJournalName = sJournalName.Remove(0, sSearch.Length)
                End If


                sSearch = "Britain's "
                If sJournalName.IndexOf(sSearch) = 0 Then
                    sJournalName = sJournalName.Remove(0, sSearch.Length)
                End If
                sSearch = "USA's "
                If sJournalName.IndexOf(sSearch) = 0 Then
                    sJournalName = sJournalName.Remove(0, sSearch.Length)
                End If

                ' Month and day possessives such as "Monday's " are also dropped only at position
                ' 0.
                For j = 0 To 11
                    sSearch = sMonth(j) & "'s "
                    If sJournalName.IndexOf(sSearch) = 0 Then
                        sJournalName = sJournalName.Remove(0, sSearch.Length)
                    End If
                Next
                For i = 0 To 6
                    sSearch = sDaysOfWeek(i) & "'s "
                    If sJournalName.IndexOf(sSearch) = 0 Then
                        sJournalName = sJournalName.Remove(0, sSearch.Length)
                    End If

                Next
            End If

        End If

        ' replace & with and - except in some specified cases
        If sJournalName.IndexOf(" & ") >= 0 Then
            ' An all-capitals name gets " AND " and any other name gets " and ", so "BRAIN &
            ' BEHAVIOR" becomes "BRAIN AND BEHAVIOR".
            If sJournalName.ToUpper = sJournalName Then
                ' originally used in upper case
                sJournalName = sJournalName.Replace(" & ", " AND ")
            Else
                sJournalName = sJournalName.Replace(" & ", " and ")

            End If

        End If

        ' The match is case-sensitive, so only title-case " And " is lowered and an all-capitals "
        ' AND " from the step above is left alone.
        If sJournalName.IndexOf(" And ") >= 0 Then
            sJournalName = sJournalName.Replace(" And ", " and ")

        End If


        ' An unmatched closing bracket is trimmed from both ends only when there is no opening
        ' bracket anywhere; the next test does the reverse. On an empty name, IndexOf returns -1
        ' and neither test fires.
        If sJournalName.IndexOf(")") >= 0 Then
            If sJournalName.IndexOf("(") < 0 Then sJournalName = sJournalName.Trim(")")
        End If

        If sJournalName.IndexOf("(") >= 0 Then
            If sJournalName.IndexOf(")") < 0 Then sJournalName = sJournalName.Trim("(")
        End If

    End Sub

    ''' <summary>
    ''' Joins the elements with sSpacer between each pair and adds none at either end, so {"a", "",
    ''' "b"} with " " gives "a  b". A Nothing array gives an empty string.
    ''' </summary>
    Public Function s_MakePhraseFromTerms(ByRef sData() As String, ByRef sSpacer As String) As String
        Dim i As Integer
        Dim sOut As String

        If sData Is Nothing Then Return ""

        sOut = sData(0)
        For i = 1 To UBound(sData)
            sOut = sOut & sSpacer & sData(i)
        Next
        Return sOut
    End Function

    ''' <summary>
    ''' Collects words from the start until it reaches the first lowercase word that is not one of
    ''' the listed connectors. Empty words are skipped, and leading connectors are kept, so {"the",
    ''' "Lancet", "of", "Medicine", "says"} gives "the Lancet of Medicine".
    ''' </summary>
    Public Function s_ExtractNounPhrase(ByRef sWords() As String) As String
        Dim i As Integer
        Dim sOut As String = ""

        If sWords Is Nothing Then Return ""

        For i = 0 To UBound(sWords)

            ' no empty words
            If sWords(i) <> "" Then

                ' This test is the reverse of the one in RationaliseJournalName: a word counts as
                ' capitalised only if lowercasing its first character changes it. Words starting
                ' with digits or punctuation therefore fall through to the connector list and end
                ' the phrase.
                If sWords(i).Substring(0, 1).ToLower <> sWords(i).Substring(0, 1) Then
                    ' capitalised, so part of the noun phrase
                    sOut = sOut & " " & sWords(i)
                Else

                    Select Case sWords(i)

                        ' conjunctions and prepositions allowed inside a noun phrase
                        Case Is = "in", "the", "of", "and", "for", "for", "&amp;", "&"
                            sOut = sOut & " " & sWords(i)
                            ' not nouns, so end noun phrase!
                        Case Else

                            ' Each word was appended with a leading space, so trimming removes the
                            ' space added before the first word.
                            Return Trim(sOut)

                    End Select

                End If

            End If

        Next i
        Return sOut.Trim
    End Function

    ''' <summary>
    ''' Scans from the last word backwards and prepends each word, so the original order is kept.
    ''' For example, {"published", "in", "Nature", "Genetics"} gives "in Nature Genetics".
    ''' </summary>
    Public Function s_ExtractNounPhraseFromEnd(ByRef sWords() As String) As String
        Dim i As Integer
        Dim sOut As String = ""

        If sWords Is Nothing Then Return ""

        For i = UBound(sWords) To 0 Step -1

            ' no empty words
            If sWords(i) <> "" Then

                If sWords(i).Substring(0, 1).ToLower <> sWords(i).Substring(0, 1) Then
                    ' capitalised, so part of the noun phrase
                    sOut = sWords(i) & " " & sOut
                Else

                    Select Case sWords(i)
                        ' conjunctions and prepositions allowed inside a noun phrase
                        Case "in", "the", "of", "and", "for", "for", "&amp;", "&"
                            sOut = sWords(i) & " " & sOut
                            ' not nouns, so end noun phrase!
                        Case Else

                            Return Trim(sOut)

                    End Select

                End If

            End If
        Next i
        Return sOut.Trim
    End Function

    ''' <summary>
    ''' Returns the line around iPos and its offset within that line. CRLF is tried first, then a
    ''' lone CR, then a lone LF, and the first kind found on either side of iPos decides the line.
    ''' For "ab" CRLF "cd" CRLF "ef" with iPos 5, the result is "cd" with offset 1.
    ''' </summary>
    Public Function s_GetLineContainingPos(ByRef sText As String, ByVal iPos As Integer, ByRef iStartPosInLine As Integer) As String
        Dim iLastStart As Integer
        Dim iNextStart As Integer


        If iPos < 0 OrElse iPos > sText.Length Then Return ""

        ' LastIndexOf with a start index searches backwards from iPos, so a delimiter beginning at
        ' iPos itself is found on both sides.
        iLastStart = sText.LastIndexOf(vbCrLf, iPos)
        iNextStart = sText.IndexOf(vbCrLf, iPos)

        If iLastStart >= 0 AndAlso iNextStart > 0 Then
            ' Debug.Print writes only in debug builds and does not change the result.
            Debug.Print(iLastStart.ToString & ", " & iNextStart.ToString)
            ' Subtracting 2 skips the two-character CRLF, so the offset counts from the first
            ' character after the break.
            iStartPosInLine = iPos - iLastStart - 2
            Return sText.Substring(iLastStart + 2, iNextStart - iLastStart - 2)
        ElseIf iLastStart >= 0 Then
            iStartPosInLine = iPos - iLastStart - 2
            Return sText.Substring(iLastStart + 2)
        ElseIf iNextStart > 0 Then
            iStartPosInLine = iPos
            Return sText.Substring(0, iNextStart)
        End If

        ' Only reached when no CRLF exists on either side of iPos. The single-character delimiters
        ' subtract 1 instead of 2.
        iLastStart = sText.LastIndexOf(vbCr, iPos)
        iNextStart = sText.IndexOf(vbCr, iPos)
        If iLastStart >= 0 AndAlso iNextStart > 0 Then
            iStartPosInLine = iPos - iLastStart - 1
            Return sText.Substring(iLastStart + 1, iNextStart - iLastStart - 1)
        ElseIf iLastStart >= 0 Then
            iStartPosInLine = iPos - iLastStart - 1
            Return sText.Substring(iLastStart + 1)
        ElseIf iNextStart > 0 Then
            iStartPosInLine = iPos
            Return sText.Substring(0, iNextStart)
        End If

        iLastStart = sText.LastIndexOf(vbLf, iPos)
        iNextStart = sText.IndexOf(vbLf, iPos)
        If iLastStart >= 0 AndAlso iNextStart > 0 Then
            iStartPosInLine = iPos - iLastStart - 1
            Return sText.Substring(iLastStart + 1, iNextStart - iLastStart - 1)
        ElseIf iLastStart >= 0 Then
            iStartPosInLine = iPos - iLastStart - 1
            Return sText.Substring(iLastStart + 1)


        ElseIf iNextStart > 0 Then
            iStartPosInLine = iPos
            Return sText.Substring(0, iNextStart)
        End If

        ' With no line break anywhere, the whole text is the line and the offset is iPos.
        iStartPosInLine = iPos
        Return sText


    End Function

    ' returns the whole paragraph (between <P...> and </P>) containing pos
    ' as well as iStartPosInPara, the offset of pos in the paragraph
    ' returns "" if none found
    Public Function s_GetParagraphContainingPos(ByRef sText As String, ByVal iPos As Integer, ByRef iStartPosInPara As Integer) As String
        ' The end is the nearest "</p>", "</P>", "<p>" or "<P>" after iPos, so a paragraph that is
        ' never closed ends at the next opening tag.
        Dim iParaEnd As Integer
        Dim iParaStart As Integer
        Dim iParaStart2 As Integer
        Dim iLastStart As Integer


        If iPos < 0 OrElse iPos > sText.Length Then Return ""

        ' find nearest end of a paragraph after iPos
        iParaEnd = sText.IndexOf("</p>", iPos)
        iLastStart = sText.IndexOf("</P>", iPos)
        ' A match at index 0 is ignored by the "> 0" test; Or and And evaluate both sides, which
        ' is harmless here.
        If iParaEnd < 0 Or (iLastStart > 0 And iLastStart < iParaEnd) Then iParaEnd = iLastStart

        iLastStart = sText.IndexOf("<p>", iPos)
        If iParaEnd < 0 Or (iLastStart > 0 And iLastStart < iParaEnd) Then iParaEnd = iLastStart
        iLastStart = sText.IndexOf("<P>", iPos)
        If iParaEnd < 0 Or (iLastStart > 0 And iLastStart < iParaEnd) Then iParaEnd = iLastStart

        ' find nearest preceding start of paragraph
        iParaStart = sText.LastIndexOf("<p>", iPos)
        iParaStart2 = sText.LastIndexOf("<P>", iPos)
        ' The start is the later of a bare "<p>" tag and a "<p " tag that carries attributes, in
        ' either case.
        If iParaStart < 0 Or (iParaStart2 > 0 And iParaStart2 > iParaStart) Then iParaStart = iParaStart2

        iLastStart = sText.LastIndexOf("<p ", iPos)
        iParaStart2 = sText.LastIndexOf("<P ", iPos)
        If iLastStart < 0 Or (iParaStart2 > 0 And iParaStart2 > iLastStart) Then iLastStart = iParaStart2

        If iParaStart < 0 AndAlso iLastStart < 0 Then Return ""

        If iParaStart > iLastStart Then
            ' The offset 3 is the length of "<p>", so the offset and the substring both begin just
            ' after the tag.
            iStartPosInPara = iPos - iParaStart - 3
            If iParaEnd > iParaStart Then
                Return sText.Substring(iParaStart + 3, iParaEnd - iParaStart - 3)
            Else
                Return sText.Substring(iParaStart + 3)
            End If
        Else
            ' find indicated end of open tag
            iParaStart = sText.IndexOf(">", iLastStart)
            ' For a tag with attributes, the content starts after the next ">". When no end tag
            ' was found, iParaEnd is -1, so this test returns an empty string. For "<p
            ' class=x>Hi</p>" with iPos 12, ">" is at 10 and the result is "Hi" with offset 1.
            If iParaStart < 0 Or iParaStart > iParaEnd Then Return ""
            iStartPosInPara = iPos - iParaStart - 1
            If iParaEnd > iParaStart Then
                Return sText.Substring(iParaStart + 1, iParaEnd - iParaStart - 1)
            Else
                Return sText.Substring(iParaStart + 1)
            End If

        End If

    End Function

    ' returns the URL starting closest before iPos in sText
    ' returns "" if none found
    Public Function s_GetURLNearestPos(ByRef sText As String, ByVal iPos As Integer) As String
        Dim iHTTPSStart As Integer
        Dim iHTTPStart As Integer
        Dim iHTTPSStartAfter As Integer
        Dim iHTTPStartAfter As Integer
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim iTemp As Integer

        ' A quick reject for text without any scheme separator, before the position checks.
        If sText = "" OrElse sText.IndexOf("://") < 0 Then Return ""
        ' if the URL is contained, get its start and end
        If iPos < 0 OrElse iPos > sText.Length Then Return ""

        iHTTPSStart = sText.LastIndexOf("https://", iPos)
        iHTTPStart = sText.LastIndexOf("http://", iPos)

        iHTTPSStartAfter = sText.IndexOf("https://", iPos)
        iHTTPStartAfter = sText.IndexOf("http://", iPos)

        If iHTTPSStart < 0 Then
            iStart = iHTTPStart
        Else
            ' Max picks the later start, and a -1 from either search never wins over a real match.
            iStart = Math.Max(iHTTPSStart, iHTTPStart)
        End If

        ' iEnd here is the start of the nearest URL after iPos, not the end of any URL.
        If iHTTPSStartAfter < 0 Then
            iEnd = iHTTPStartAfter
        ElseIf iHTTPStartAfter < 0 Then
            iEnd = iHTTPSStartAfter
        Else
            iEnd = Math.Min(iHTTPSStartAfter, iHTTPStartAfter)
        End If

        If iStart < 0 AndAlso iEnd < 0 Then Return ""

        If iStart < 0 Then
            iStart = iEnd
        ElseIf iEnd < 0 Then
            ' do nothing
        Else
            ' work out which is closest
            iTemp = sText.IndexOf(" ", iStart)
            iHTTPStartAfter = sText.IndexOf("""", iStart)
            If iHTTPStartAfter > 0 AndAlso iHTTPStartAfter < iTemp Then iTemp = iHTTPStartAfter
            If iEnd - iPos < iPos - iTemp Then
                iStart = iEnd
            End If
        End If

        If iStart < 0 Then Return ""

        ' The URL ends at the earliest space, quote, CRLF, LF, CR, tab or "</" found after its
        ' start.
        iTemp = sText.IndexOf(" ", iStart)
        iHTTPStartAfter = sText.IndexOf("""", iStart)
        If iHTTPStartAfter > 0 AndAlso (iHTTPStartAfter < iTemp Or iTemp < 0) Then iTemp = iHTTPStartAfter
        iHTTPStartAfter = sText.IndexOf(vbCrLf, iStart)
        If iHTTPStartAfter > 0 AndAlso (iHTTPStartAfter < iTemp Or iTemp < 0) Then iTemp = iHTTPStartAfter
        iHTTPStartAfter = sText.IndexOf(vbLf, iStart)
        If iHTTPStartAfter > 0 AndAlso (iHTTPStartAfter < iTemp Or iTemp < 0) Then iTemp = iHTTPStartAfter
        iHTTPStartAfter = sText.IndexOf(vbCr, iStart)
        If iHTTPStartAfter > 0 AndAlso (iHTTPStartAfter < iTemp Or iTemp < 0) Then iTemp = iHTTPStartAfter
        iHTTPStartAfter = sText.IndexOf(vbTab, iStart)
        If iHTTPStartAfter > 0 AndAlso (iHTTPStartAfter < iTemp Or iTemp < 0) Then iTemp = iHTTPStartAfter
        iHTTPStartAfter = sText.IndexOf("</", iStart)
        If iHTTPStartAfter > 0 AndAlso (iHTTPStartAfter < iTemp Or iTemp < 0) Then iTemp = iHTTPStartAfter

        ' When no terminator is found, iTemp stays -1 and the URL runs to the end of the text.
        If iTemp < iStart Then
            Return sText.Substring(iStart)
        End If

        Return sText.Substring(iStart, iTemp - iStart)

    End Function

    ' counts lines in an ascii file
    Public Function i_CountLinesInFile_ASCII(ByRef sFileName As String) As Integer
        ' Uses Visual Basic file-number I/O and counts LineInput calls until EOF. A missing file
        ' and an empty file both give 0.
        Dim iFileNum As Integer
        Dim sLine As String
        Dim iCount As Integer

        If File.Exists(sFileName) = False Then Return 0

        iFileNum = FreeFile()
        FileOpen(iFileNum, sFileName, OpenMode.Input)
        Do While EOF(iFileNum) = False
            sLine = LineInput(iFileNum)
            iCount += 1
        Loop


        FileClose(iFileNum)

        Return iCount


    End Function


    Public Function i_ListCRInFile(ByRef sSourceFile As String, ByVal sTargetFile As String, _
    ByRef frmForm As Windows.Forms.Form) As Integer
        ' The output is a tab-separated table with a header row, created or overwritten at
        ' sTargetFile before the source is opened.
        Dim writeFile As New IO.StreamWriter(sTargetFile)
        writeFile.WriteLine("Pos" & vbTab & "Len")
        Dim iCharNum As Integer
        Dim iLastCRCharNum As Integer
        Dim iNumCR As Integer

        Try
            Using pathSourceReader As New StreamReader(sSourceFile)
                Do While Not pathSourceReader.EndOfStream
                    ' Reads one character per pass, and only slot 0 of the buffer is used.
                    ' StreamReader decodes the text, so positions count characters, not bytes.
                    Dim oBuffer(1) As Char
                    pathSourceReader.Read(oBuffer, 0, 1)
                    iCharNum += 1
                    If oBuffer(0) = vbCr Then
                        ' Subtraction binds tighter than &, so Len is computed first. It counts
                        ' the characters since the previous CR, including this CR and any LF
                        ' before it. For "ab" CR LF "cd" CR, the rows are 3 then 7 with length 4.
                        writeFile.WriteLine(iCharNum & vbTab & iCharNum - iLastCRCharNum)
                        iLastCRCharNum = iCharNum
                        iNumCR += 1
                        ' Every 1000 carriage returns, the form caption shows progress and
                        ' DoEvents lets the window repaint during long files.
                        If iNumCR Mod 1000 = 0 Then
                            frmForm.Text = iNumCR & " lines, av chars per line: " & CDbl(iCharNum) / CDbl(iNumCR)
                            Application.DoEvents()
                        End If

                    End If
                Loop
            End Using
        Finally
            ' The writer is closed in Finally, so the table file is released even if reading the
            ' source throws.
            writeFile.Close()
        End Try
        Return iNumCR


    End Function

    ''' <summary>
    ''' Copies a 1-based tab-separated column from each input line into a column of the matching
    ''' line of the output file. It rewrites the output from a ".bak" copy, pairing lines strictly
    ''' by position.
    ''' </summary>
    Public Sub CopyFile1ColumnToFile2(ByVal sInputFile As String, ByVal iInputFileColumn As Integer, ByVal bIgnoreInputFileFirstLine As Boolean, _
    ByVal sOutputFile As String, ByVal iOutputFileColumn As Integer, ByVal bIgnoreOutputFileFirstLine As Boolean)
        Dim iFichierA As Integer
        Dim iFichierB As Integer
        Dim iFichierC As Integer
        Dim sLineA As String
        Dim sLineC As String
        Dim sArrayA() As String
        Dim sArrayB() As String

        ' open input file 
        iFichierA = FreeFile()
        FileOpen(iFichierA, sInputFile, OpenMode.Input, OpenAccess.Read)
        ' first line may be headings
        If bIgnoreInputFileFirstLine And EOF(iFichierA) = False Then sLineA = LineInput(iFichierA)

        ' rename output file, create a new output file with dummy name
        Try
            ' Rename throws when the backup name is taken or the file cannot be moved. The user
            ' must answer Yes to replace the old backup, and any other answer ends the whole
            ' program through End.
            Rename(sOutputFile, sOutputFile & ".bak")
        Catch ex As Exception
            If MsgBox("Overwrite file " & sOutputFile & ".bak? Unless you say yes, this program will terminate!", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                File.Delete(sOutputFile & ".bak")
                File.Move(sOutputFile, sOutputFile & ".bak")
            Else
                End
            End If
        End Try

        ' The old contents are read from the backup while a new file with the original name is
        ' written.
        iFichierB = FreeFile()
        FileOpen(iFichierB, sOutputFile & ".bak", OpenMode.Input, OpenAccess.Read)
        iFichierC = FreeFile()
        FileOpen(iFichierC, sOutputFile, OpenMode.Output, OpenAccess.Write)
        ' if headings get first line
        If bIgnoreOutputFileFirstLine And EOF(iFichierB) = False Then
            ' The heading line is copied unchanged.
            sLineA = LineInput(iFichierB)
            PrintLine(iFichierC, sLineA)
        End If

        ' The loop stops as soon as either file ends, so backup lines after that point are not
        ' written to the new file.
        Do Until EOF(iFichierB) Or EOF(iFichierA)
            ' get a line of text
            sLineA = LineInput(iFichierA)
            If sLineA <> "" Then
                sArrayA = Split(sLineA, vbTab)
                ' The input line must have at least iInputFileColumn fields. For example, with
                ' column 2, "a" TAB "b" supplies "b".
                If UBound(sArrayA) + 1 >= iInputFileColumn Then
                    sLineC = sArrayA(iInputFileColumn - 1)
                    ' get a line of text
                    sLineA = LineInput(iFichierB)
                    If sLineA <> "" Then
                        sArrayB = Split(sLineA, vbTab)
                        ' A backup line with too few fields is not written at all.
                        If UBound(sArrayB) + 1 >= iOutputFileColumn Then
                            sArrayB(iOutputFileColumn - 1) = sLineC
                            PrintLine(iFichierC, Join(sArrayB, vbTab))
                        End If

                    Else
                        ' A blank backup line paired with a non-blank input line writes nothing
                        ' and shows a warning.
                        MsgBox("Warning! Only the input file had a non-zero line! " & Join(sArrayA, vbTab))
                    End If
                Else
                    ' When the input line is too short, the paired backup line is copied through
                    ' unchanged.
                    PrintLine(iFichierC, LineInput(iFichierB))
                End If
            Else
                ' A blank input line still consumes one backup line, which keeps the two files in
                ' step. That backup line is not written, and a warning is shown if it was
                ' non-blank.
                sLineA = LineInput(iFichierB)
                If sLineA <> "" Then MsgBox("Warning! Only the output file had a non-zero line!" & sLineA)

            End If

        Loop


        ' close file
        FileClose(iFichierA, iFichierB, iFichierC)

    End Sub


End Module
