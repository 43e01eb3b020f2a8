Partial Module twitterMonitor

    ''' <summary>
    ''' Each heading is matched case-sensitively and replaced with a single space rather than
    ''' deleted, so the words on either side stay apart; "RESULTS:We found" becomes "  We found".
    ''' Replace acts on every occurrence, so a heading word that also appears mid-sentence, such as
    ''' "Summary" or "Limitations", is removed there too. A Nothing string makes the first IndexOf
    ''' throw a NullReferenceException, so callers must pass a real string, even an empty one.
    ''' </summary>
    Public Sub CleanKeywordsFromAbstract(ByRef sAbstract As String)

        Dim sWordToRemove As String


        'all caps

        sWordToRemove = "RESEARCH LETTER"
        ' The IndexOf test only skips a Replace that would find nothing, and the result is the
        ' same either way. Upper-case headings come first and their mixed-case forms later; since
        ' no case folding happens, each spelling needs its own step.
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If
        sWordToRemove = "Research letter"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "Text:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "ABSTRACT:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' The outer test on the bare stem is a prefilter. When it fails, none of the longer
        ' variants inside can match, so the whole group is skipped. Later groups follow the same
        ' pattern.
        If (sAbstract.IndexOf("BACKGROUND") >= 0) Then
            sWordToRemove = "BACKGROUND:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "BACKGROUND."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "BACKGROUND "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

        End If


        sWordToRemove = "RECENT FINDINGS"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "AIMS:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        If (sAbstract.IndexOf("OBJECTIVE") >= 0) Then
            ' Longer spellings run before their prefixes. "OBJECTIVES:" is taken before
            ' "OBJECTIVES"; in the other order, "OBJECTIVES: x" would become " : x" with the colon
            ' stranded.
            sWordToRemove = "OBJECTIVES:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "OBJECTIVES"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "OBJECTIVE:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            ' The trailing space stops this form from matching inside "OBJECTIVES", so it only
            ' catches the singular heading followed by a space.
            sWordToRemove = "OBJECTIVE "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "OBJECTIVE."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        sWordToRemove = "RATIONALE"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "IMPORTANCE"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "PURPOSE OF REVIEW"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' Only the two compound design headings are removed here. A bare "DESIGN" is left in
        ' place, and "STUDY DESIGN:" has its own step below.
        If sAbstract.IndexOf("DESIGN") >= 0 Then
            sWordToRemove = "DESIGN, SETTING, AND PARTICIPANTS"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "DESIGN, TIME AND SETTING"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        sWordToRemove = "INTERVENTIONS:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "STUDY DESIGN:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "MATERIALS:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' "METHOD:" is not a prefix of "METHODS:", so both colon forms are listed. "METHODS"
        ' without punctuation runs last and catches any remaining plural heading.
        If sAbstract.IndexOf("METHOD") >= 0 Then
            sWordToRemove = "METHOD:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "METHODS:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "METHODS"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        sWordToRemove = "MAIN OUTCOME MEASURES:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "MAIN OUTCOMES AND MEASURES:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' This shorter form runs after the "MAIN" form, so "MAIN OUTCOMES AND MEASURES:"
        ' disappears whole instead of leaving "MAIN" behind.
        sWordToRemove = "OUTCOMES AND MEASURES:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "OBSERVATIONS"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' With "RESULTS:" taken first, "RESULTS: We found" becomes "  We found". In the other
        ' order it would become " : We found".
        If sAbstract.IndexOf("RESULTS") >= 0 Then
            sWordToRemove = "RESULTS:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "RESULTS"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If


        sWordToRemove = "DISCUSSION"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' "CONCLUSIONS AND RELEVANCE" and "CONCLUSIONS:" come before the bare "CONCLUSIONS", so a
        ' longer heading is removed as one piece rather than leaving "AND RELEVANCE" or a colon.
        If (sAbstract.IndexOf("CONCLUSION") >= 0) Then
            sWordToRemove = "CONCLUSION:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "CONCLUSION."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "CONCLUSION "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "CONCLUSIONS AND RELEVANCE"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "CONCLUSIONS:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "CONCLUSIONS"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        ' This upper-case step is independent of the mixed-case "Summary" group below, because
        ' matching is exact on case.
        sWordToRemove = "SUMMARY"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "COPYRIGHT"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' Only the capitalised word followed by a colon, full stop or space is removed here. The
        ' lower-case "abstract" in "Graphical abstract:" is untouched by this group and has its
        ' own step.
        If (sAbstract.IndexOf("Abstract") >= 0) Then
            sWordToRemove = "Abstract:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "Abstract."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "Abstract "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        ' "Summary & objectives" must precede "Summary", which would otherwise consume the first
        ' word and leave " & objectives".
        If (sAbstract.IndexOf("Summary") >= 0) Then
            sWordToRemove = "Summary & objectives"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Summary:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Summary"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        sWordToRemove = "Graphical abstract:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' "Aim:" is not a substring of "Aims:" or of "Aim of the study:", so the three steps do
        ' not interfere and each removes its own heading whole.
        If (sAbstract.IndexOf("Aim") >= 0) Then
            sWordToRemove = "Aims:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Aim:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Aim of the study:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        ' Dropping the first letter lets the prefilter pass for either "Introduction" or
        ' "introduction", though only the capitalised forms are then removed.
        If (sAbstract.IndexOf("ntroduction") >= 0) Then
            sWordToRemove = "Introduction:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Introduction."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Introduction "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        ' Both "Background and Objectives" spellings run before "Background ", which would
        ' otherwise match their first word and leave "and Objectives" in the text.
        If (sAbstract.IndexOf("Background") >= 0) Then
            sWordToRemove = "Background:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Background."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Background and Objectives"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Background and objectives"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Background "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        ' This prefilter uses > 0, so the group is skipped only when the stem sits at position 0.
        ' An abstract opening with "Objective" has the stem at position 1 and still qualifies.
        If (sAbstract.IndexOf("bjective") > 0) Then
            sWordToRemove = "Objectives:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Objectives "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Objectives."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Objective "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Objective."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Objective:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

        End If


        sWordToRemove = "Problem statement:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If


        ' "Purpose-" and "Purpose -" are removed before "Purpose ", which would otherwise match
        ' "Purpose - x" and leave " - x".
        If (sAbstract.IndexOf("Purpose") >= 0) Then
            sWordToRemove = "Purpose:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Purpose-"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Purpose -"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Purpose "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

        End If

        sWordToRemove = "Motivation:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If


        sWordToRemove = "Data Descriptor:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "Data descriptor:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' Each compound design heading is listed separately because they differ in case, separator
        ' or punctuation and Replace removes only exact matches. For example, "Design/methodology/
        ' approach", with a space after the last slash, needs its own entry.
        If (sAbstract.IndexOf("Design") >= 0) Then
            sWordToRemove = "Design/methodology/approach"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design-methodology-approach"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design/methodology/ approach"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design -"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design and methods."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design, Sample, and Setting"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design, Setting, Participants, and Measurements"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design, Setting, Participants, & Measurements"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design, setting, participants, & measurements"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design, setting, participants, & measurement"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design, settings, participants, & measurements"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design, time and setting:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Design, Time and Setting"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        sWordToRemove = "Paticipants:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "Main Outcome Measures"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If
        If (sAbstract.IndexOf("Materials") >= 0) Then
            sWordToRemove = "Materials and methods:"

            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "Materials and Methods:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "Materials."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If


            sWordToRemove = "Materials:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        ' "Methods " with a trailing space also removes the capitalised word where it starts a
        ' sentence in running text, as in "Methods were compared" becoming "  were compared".
        If (sAbstract.IndexOf("Methods") >= 0) Then
            sWordToRemove = "Methods."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Methods:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Methods "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

        End If

        If (sAbstract.IndexOf("Study Design") >= 0) Then
            sWordToRemove = "Study Design:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "Study Design/Methods"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        sWordToRemove = "Main Outcome Measurements"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "Main outcome measures:"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' Only the colon and dash forms are removed. There is no bare "Findings " step, so the
        ' word survives in plain prose.
        If (sAbstract.IndexOf("Findings") >= 0) Then
            sWordToRemove = "Findings:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Findings-"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Findings -"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If
        If (sAbstract.IndexOf("Results") >= 0) Then
            sWordToRemove = "Results:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Results."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Results "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        ' Dropping the first letter lets the prefilter pass for "Implications" or "implications".
        ' "Practical implications -" runs before "Practical implications ", so the dash goes with
        ' the heading instead of being left as " -".
        If (sAbstract.IndexOf("mplications") >= 0) Then
            sWordToRemove = "Practical implications:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Practical implications -"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Practical implications "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Practical Implications"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Research limitations/implications"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Research limitations-implications"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        ' "Limitations:" goes first so its colon is not left behind. The bare "Limitations" then
        ' removes every other occurrence, in headings or prose alike.
        If (sAbstract.IndexOf("Limitations") >= 0) Then
            sWordToRemove = "Limitations:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Limitations"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        If (sAbstract.IndexOf("Discussion") >= 0) Then
            sWordToRemove = "Discussion:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Discussion."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If

        ' The lower-case stem lets "Key conclusions" through the prefilter even when no
        ' capitalised Conclusion heading is present.
        If (sAbstract.IndexOf("onclusion") >= 0) Then
            sWordToRemove = "Conclusion:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Conclusion."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Conclusion "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "Conclusions:"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "Conclusions "
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "Conclusions."
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If


            sWordToRemove = "Key conclusions"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

        End If

        If (sAbstract.IndexOf("Statement") >= 0) Then
            sWordToRemove = "Statement of relevance"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "Statement of significance"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

            sWordToRemove = "Statement of Significance"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If

        End If

        If (sAbstract.IndexOf("Originality") >= 0) Then
            sWordToRemove = "Originality/value"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
            sWordToRemove = "Originality-value"
            If sAbstract.IndexOf(sWordToRemove) >= 0 Then
                sAbstract = sAbstract.Replace(sWordToRemove, " ")
            End If
        End If
        ' Question-style headings are removed whole, including the question mark. The apostrophe
        ' in "What's" must match this exact character.
        sWordToRemove = "What's already known about this topic?"

        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        sWordToRemove = "What does this study add?"
        If sAbstract.IndexOf(sWordToRemove) >= 0 Then
            sAbstract = sAbstract.Replace(sWordToRemove, " ")
        End If

        ' Bracket removal works on the string after the headings are gone. Square brackets go
        ' first, so a round bracket inside a square one is cut along with it.
        CleanSquareBracketsFromAbstract(sAbstract)
        CleanRoundBracketsFromAbstract(sAbstract)

    End Sub

    ''' <summary>
    ''' Repeatedly deletes the first span from "[" to the next "]" until a pass no longer shortens
    ''' the text. Example: "shown [12] here" has "[" at 6 and "]" at 9, giving "shown " &amp; "here"
    ''' = "shown here". The method stops when no "[" remains, or when an "[" has no later "]",
    ''' leaving that tail as it is.
    ''' </summary>
    Public Sub CleanSquareBracketsFromAbstract(ByRef sAbstract As String)

        Dim iPosStart As Integer
        Dim iPosEnd As Integer
        Dim iOldLength As Integer


        ' The length is recorded before each pass. The loop ends as soon as a pass does not
        ' shorten the string, so it cannot spin on a bracket whose cut failed inside the Try.
        Do
            iOldLength = sAbstract.Length
            iPosStart = sAbstract.IndexOf("[")
            If iPosStart < 0 Then
                Exit Do
            Else
                ' The search for "]" starts at the "[" itself, so brackets are not paired by
                ' nesting. In "[a [b] c]" the first cut removes "[a [b]" and leaves " c]", which
                ' no later pass touches because no "[" remains.
                iPosEnd = sAbstract.IndexOf("]", iPosStart)
                If iPosEnd < 0 Then
                    Exit Do
                End If

                Try
                    If iPosEnd > sAbstract.Length = 3 Then
                        sAbstract = sAbstract.Substring(0, iPosStart - 1).Trim
                    End If

                    ' A bracket at position 0 or 1 also drops everything before it, so "x[1] text"
                    ' becomes "text". Otherwise the text before the bracket is kept untrimmed and
                    ' the text after it is trimmed, so the space before the bracket serves as the
                    ' separator.
                    If iPosStart < 2 Then
                        sAbstract = sAbstract.Substring(iPosEnd + 1).Trim
                    Else
                        sAbstract = sAbstract.Substring(0, iPosStart) & sAbstract.Substring(iPosEnd + 1).Trim
                    End If
                Catch ex As Exception

                End Try

            End If

        Loop Until sAbstract.Length >= iOldLength

    End Sub

    ''' <summary>
    ''' Runs two passes. The first removes parenthesised spans that contain "20" or "19"; the second
    ''' removes every "(Fig" reference. Unlike the square-bracket pass, the first pass pairs
    ''' brackets by nesting and moves a scan position forward past brackets it keeps.
    ''' </summary>
    Public Sub CleanRoundBracketsFromAbstract(ByRef sAbstract As String)

        Dim iPosStart As Integer
        Dim iPosTemp As Integer
        Dim iPosEnd As Integer
        Dim iOldLength As Integer
        ' Scan position for the next "(". It starts at 0 as a default Integer and only moves
        ' forward.
        Dim i_StartFrom As Integer

        'remvoe any round brackets which contain a publication year
        Do
            iOldLength = sAbstract.Length

            iPosStart = sAbstract.IndexOf("(", i_StartFrom)
            If iPosStart < 0 Then
                Exit Do
            End If


            ' Because pairing respects nesting, "(see (2019) data)" is treated as one span from
            ' the outer "(" to its own ")". An unpaired "(" ends the whole first pass, so no later
            ' bracket is examined.
            iPosEnd = i_GetMatchingEndBracket(sAbstract, "(", ")", iPosStart)
            If iPosEnd < 0 Then Exit Do

            ' The year test only looks for the two characters "20", or failing that "19", between
            ' the brackets. Any parenthesis holding those digits, such as "(n = 120)", is treated
            ' the same way and removed.
            iPosTemp = sAbstract.IndexOf("20", iPosStart)

            ' IndexOf("20") searches the rest of the text, so a hit after the closing bracket
            ' counts as none and "19" is tried instead.
            If iPosTemp < 0 OrElse iPosTemp > iPosEnd Then
                iPosTemp = sAbstract.IndexOf("19", iPosStart)
            End If

            ' Example: in "shown (et al., 2019) here" the "(" is at 6, the ")" at 19 and "20" at
            ' 15. The span is therefore cut, and the text becomes "shown here".
            If iPosTemp > 0 AndAlso iPosTemp < iPosEnd Then 'we've got a publication year, remove this
                Try
                    If iPosEnd > sAbstract.Length = 3 Then
                        sAbstract = sAbstract.Substring(0, iPosStart - 1).Trim
                    End If

                    If iPosStart < 2 Then
                        sAbstract = sAbstract.Substring(iPosEnd + 1).Trim
                    Else
                        sAbstract = sAbstract.Substring(0, iPosStart) & sAbstract.Substring(iPosEnd + 1).Trim
                    End If
                Catch ex As Exception
                End Try
            Else 'this bracket is empty or not a year

                ' A kept bracket moves the scan to its closing bracket, and the shared increment
                ' below steps past it. Brackets nested inside a kept one are therefore not visited
                ' on their own.
                i_StartFrom = iPosEnd
            End If

            ' The pass ends once the scan position is within five characters of the end. A "("
            ' found there would have at most four characters after it, too few for a four-digit
            ' year plus ")".
            i_StartFrom += 1
        Loop Until i_StartFrom >= sAbstract.Length - 5

        '(Fig?.?)


        Do
            ' The recorded length makes this loop repeat only while each pass shortens the string,
            ' so a failed cut ends it.
            iOldLength = sAbstract.Length

            ' Every span from "(Fig" to the next ")" is cut, so "(Fig. 2)" and "(Figure 3A)" both
            ' go. Matching is on the capitalised form only, so "(fig. 2)" stays.
            iPosStart = sAbstract.IndexOf("(Fig")
            If iPosStart < 0 Then
                Exit Do
            End If

            ' The search for ")" starts inside the "Fig" letters and takes the first ")" after
            ' them; nested brackets are not paired in this pass.
            iPosEnd = sAbstract.IndexOf(")", iPosStart + 3)
            If iPosEnd < 0 Then
                Exit Do
            End If

            Try
                If iPosEnd > sAbstract.Length = 3 Then
                    sAbstract = sAbstract.Substring(0, iPosStart - 1).Trim
                End If

                If iPosStart < 2 Then
                    sAbstract = sAbstract.Substring(iPosEnd + 1).Trim
                Else
                    sAbstract = sAbstract.Substring(0, iPosStart) & sAbstract.Substring(iPosEnd + 1).Trim
                End If

            Catch ex As Exception

            End Try
        Loop While sAbstract.Length < iOldLength

    End Sub

    ''' <summary>
    ''' Returns the index of the end bracket that closes the start bracket at iFirstStartBracket, or
    ''' -1 when none does. The loop compares single characters with the bracket strings, so it works
    ''' for one-character brackets. The ByRef parameters are only read.
    ''' </summary>
    Public Function i_GetMatchingEndBracket(ByRef sText As String, _
                                           ByRef sStartBracket As String, _
                                           ByRef sEndBracket As String, _
                                           ByVal iFirstStartBracket As Integer) As Integer

        'works out first matching end bracket for a given start bracket
        Dim iPosEnd As Integer
        Dim iNumberOfOpenBrackets As Integer
        Dim i As Integer
        Dim iPosStart As Integer
        Dim sChar As String

        ' Fast path: when no other start bracket appears before the first end bracket, that end
        ' bracket is the match and no counting is needed. "(2019) and (x)" returns 5 at once,
        ' because the next "(" is at 11.
        iPosEnd = sText.IndexOf(sEndBracket, iFirstStartBracket)
        If iPosEnd < 0 Then
            i_GetMatchingEndBracket = -1
            Exit Function
        Else
            iPosStart = sText.IndexOf(sStartBracket, iFirstStartBracket + 1)
            If iPosStart < 0 OrElse iPosStart > iPosEnd Then
                i_GetMatchingEndBracket = iPosEnd
                Exit Function
            End If
        End If


        ' Counting starts at 1 for the bracket at iFirstStartBracket and scans from the character
        ' after it. Example: "(a (b) c)" with start 0 reaches 2 at index 3, 1 at index 5 and 0 at
        ' index 8, which is returned.
        iNumberOfOpenBrackets = 1

        For i = iFirstStartBracket + 1 To sText.Length - 1
            sChar = sText.Substring(i, 1)
            If sChar = sStartBracket Then
                iNumberOfOpenBrackets = iNumberOfOpenBrackets + 1
            ElseIf sChar = sEndBracket Then
                iNumberOfOpenBrackets = iNumberOfOpenBrackets - 1
                If iNumberOfOpenBrackets = 0 Then
                    i_GetMatchingEndBracket = i
                    Exit Function
                End If
            End If
        Next

        'no matching bracket found
        i_GetMatchingEndBracket = -1

    End Function

    Public Sub RemoveAbstractCopyrightStatement(ByRef sAbstract As String)

        Dim iPos As Integer

        ' The last occurrence of the marker is used, trying the bracketed form first and then two
        ' fallbacks, so a mention earlier in the body is not chosen over the trailing notice.
        iPos = sAbstract.LastIndexOf("(PsycINFO")
        If iPos < 0 Then iPos = sAbstract.LastIndexOf(" PsycINFO Database")
        If iPos < 0 Then iPos = sAbstract.LastIndexOf("(PsycINFO Database")
        ' The cut happens only when the marker lies in the second half of the text, or the text is
        ' under 100 characters, so a mention in the body of a long abstract is kept. Example: in a
        ' 300-character abstract, a marker at 250 is past 150, so the first 249 characters remain.
        ' iPos > 0 keeps iPos - 1 from going negative.
        If iPos > 0 AndAlso (iPos > sAbstract.Length / 2 OrElse sAbstract.Length < 100) Then
            sAbstract = sAbstract.Substring(0, iPos - 1)
        End If

        'sometimes a copy right statement does not include the year but does include (c) which has been substituted with © here

        If sAbstract.IndexOf("Copyright ©") > 0 Then
            sAbstract = sAbstract.Replace("Copyright ©", "©")
        End If
        If sAbstract.IndexOf("Copyright©") > 0 Then
            sAbstract = sAbstract.Replace("Copyright©", "©")
        End If

        If sAbstract.IndexOf("This journal is ©") > 0 Then
            sAbstract = sAbstract.Replace("This journal is ©", "©")
        End If

        ' The helper returns a Boolean. When the first call reports True it is called once more;
        ' only when it reports False is the variant without © tried instead.
        If b_RemoveCopyrightStatementWithC(sAbstract) Then
            b_RemoveCopyrightStatementWithC(sAbstract)
        Else
            b_RemoveCopyrightStatementWithOutC(sAbstract)
        End If

        ' Runs after whichever branch was taken above, on the string as those helpers left it.
        b_RemovePublisherStatement(sAbstract)

        ' Any exception from RemoveMiscTexts is caught and discarded. The changes already made to
        ' sAbstract stand, and the caller is not told.
        Try
            RemoveMiscTexts(sAbstract)
        Catch ex As Exception

        End Try

    End Sub

End Module
