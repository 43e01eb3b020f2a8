Option Strict Off
Option Explicit On

Partial Module twitterMonitor

    ''' <summary>
    ''' Runs a fixed sequence of boilerplate removals over the abstract, and the caller sees only
    ''' the rewritten string. Divisions such as Length / 4 yield a Double, so thresholds can be
    ''' fractional: for a 402-character text the quarter mark is 100.5.
    ''' </summary>
    Private Sub RemoveMiscTexts(ByRef sAbstract As String)
        Dim sText As String
        Dim iStart As Integer
        Dim i_Length As Integer
        Dim iLastIndex As Integer

        ' This rights notice is deleted wherever it occurs, before any positional test, so the
        ' lengths used below already exclude it.
        sText = "Author(s) retain copyright, but ASIS & T receives an exclusive publication license"
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "").Trim()

        ' Each fallback search runs only when every earlier phrase is absent altogether. If the
        ' first phrase is found deep in the text, the later ones are never tried and the block
        ' does nothing.
        iStart = sAbstract.IndexOf("Licensee ")
        If iStart < 0 Then iStart = sAbstract.IndexOf("licensee BioMed ")
        If iStart < 0 Then iStart = sAbstract.IndexOf("licensee Springer")
        If iStart < 0 Then iStart = sAbstract.IndexOf("; licensee")
        ' A licence phrase within the first 11 characters marks a leading licence sentence. The
        ' text is cut just after the first period followed by a space, provided that period lies
        ' in the first quarter. Example: length 400 and ". " at 60 keeps everything from index 61.
        If iStart >= 0 AndAlso iStart <= 10 Then
            i_Length = sAbstract.IndexOf(". ")
            If i_Length > 0 AndAlso i_Length < sAbstract.Length / 4 Then sAbstract = sAbstract.Substring(i_Length + 1)
        End If

        iStart = sAbstract.IndexOf("Ltd.")
        ' A company suffix at index 0 or 1 is dropped together with everything up to the first
        ' period, but only when that period is within the first ten characters and the text is
        ' longer than ten characters.
        If iStart = 0 Or iStart = 1 Then
            i_Length = sAbstract.IndexOf(".")
            If i_Length > 0 AndAlso i_Length < 10 AndAlso sAbstract.Length > 10 Then sAbstract = sAbstract.Substring(i_Length + 1)
        End If

        iStart = sAbstract.IndexOf("[Article copies available")
        ' Trailing notices are cut only when they start past the midpoint, so a notice mentioned
        ' early never wipes the abstract. Substring(0, iStart - 1) also drops the character just
        ' before the marker.
        If iStart > 0 AndAlso iStart > sAbstract.Length / 2 Then sAbstract = sAbstract.Substring(0, iStart - 1).Trim()

        iStart = sAbstract.IndexOf("This article originally published")
        If iStart > 0 AndAlso iStart > sAbstract.Length / 2 Then sAbstract = sAbstract.Substring(0, iStart - 1).Trim()


        ' Replace some common strings
        If sAbstract.IndexOf("ight") >= 0 Then

            sText = "All rights reserved."
            If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "").Trim()

            sText = "All right sreserved."
            If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "").Trim()

            sText = "All Rights reserved."
            If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "").Trim()

            sText = "All rights Reserved."
            If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "").Trim()

            sText = "All right resevered."
            If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "").Trim()

            sText = "All Rights Resreved."
            If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "").Trim()

            sText = "All rights resrerved."
            If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "").Trim()

        End If

        iStart = sAbstract.IndexOf("Copyright:")
        If iStart > 0 AndAlso iStart > sAbstract.Length - 20 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.IndexOf(" copyright")
        If iStart > 0 AndAlso iStart > sAbstract.Length - 13 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        ' Some company names: "copyright 1999 Elsevier Science Inc."
        ' "Copyright 1996, Blackwell Publishers Ltd."

        iStart = sAbstract.LastIndexOf(" Elsevier Science ")
        ' LastIndexOf picks the final mention of each publisher name. The tail from that mention
        ' is removed when it starts at or beyond one quarter of the length.
        If iStart < 0 Then iStart = sAbstract.LastIndexOf(" John Wiley ")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf(" Blackwell Publishers Ltd")
        If iStart >= 0 AndAlso iStart >= sAbstract.Length / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("Availability and implementation")
        If iStart >= 0 AndAlso iStart >= sAbstract.Length / 2 Then sAbstract = sAbstract.Substring(0, iStart).Trim()
        ' When "upplement" is absent, iStart keeps the value from the search above, so the later
        ' fallbacks run only if that search also failed. After a cut there, iStart is at or beyond
        ' the new length, which is why the truncation below clamps with Math.Min.
        If sAbstract.IndexOf("upplement") >= 0 Then
            iStart = sAbstract.LastIndexOf("Supplementary Material is available")
            If iStart < 0 Then iStart = sAbstract.LastIndexOf("Supplemental materials are available for this")
            If iStart < 0 Then iStart = sAbstract.LastIndexOf("Supplementary information")
        End If


        If iStart < 0 Then iStart = sAbstract.LastIndexOf("Bibliography:")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("Video:")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("Video ")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("MSC:")
        ' The first marker found, in fallback order, wins. The tail from it is removed only when
        ' it lies in the second half of the text.
        If iStart >= 0 AndAlso iStart >= sAbstract.Length / 2 Then sAbstract = sAbstract.Substring(0, Math.Min(iStart, sAbstract.Length)).Trim()

        ' Placeholder phrases for figures and formulas are deleted wherever they appear, guarded
        ' by one shared substring test.
        If sAbstract.IndexOf("resented") >= 0 Then
            If sAbstract.IndexOf("Figure Presented") >= 0 Then sAbstract = sAbstract.Replace("Figure Presented", "").Trim()
            If sAbstract.IndexOf("Figure presented") >= 0 Then sAbstract = sAbstract.Replace("Figure presented", "").Trim()
            If sAbstract.IndexOf("(Formula presented.)") >= 0 Then sAbstract = sAbstract.Replace("(Formula presented.)", "").Trim()
        End If

        ' LastIndexOf chooses the final occurrence of each open-licence phrase. Later phrases are
        ' tried only when all earlier ones are missing entirely.
        iStart = sAbstract.LastIndexOf("Creative Commons Attribution (CC-BY)")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("Creative Commons Attribution License (CC BY)")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("licensed under Creative Commons Licenses")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("Creative Commons Attribution (CC BY)")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("under the terms of the CC BY ")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("Creative Commons Attribution License")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("Creative Commons CC0")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("This is an open-access article distributed ")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("which permits unrestricted use, provided the original ")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("terms of the Creative Commons Attribution")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("Further distribution of this work ")
        ' A licence statement found in the first half is treated as the leading sentence and
        ' dropped. This happens only when its sentence end also lies in the first half. Example:
        ' marker at 10 in a 500-character text and ". " at 140 keeps the trimmed text from 141.
        If iStart >= 0 AndAlso iStart <= sAbstract.Length / 2 Then
            '     the sentence may not start just after the "(CC-BY)" text
            i_Length = sAbstract.IndexOf(". ", iStart + 20)
            If i_Length > 0 AndAlso i_Length <= sAbstract.Length / 2 Then sAbstract = sAbstract.Substring(i_Length + 1).Trim()
        End If
        ' Open-access sentences past the midpoint are treated as a trailer and cut off. An index
        ' of -1 never passes the test, so nothing happens when none is found.
        If sAbstract.IndexOf("open") >= 0 Then
            iStart = sAbstract.LastIndexOf("This is an open-access article")
            If iStart < 0 Then iStart = sAbstract.LastIndexOf("This is an open access article")
            If iStart < 0 Then iStart = sAbstract.LastIndexOf("This open access article")
            If iStart < 0 Then iStart = sAbstract.LastIndexOf("This article is an open access")
            If iStart > sAbstract.Length / 2 Then sAbstract = sAbstract.Substring(0, iStart).Trim()
        End If
        iStart = sAbstract.IndexOf("The use, distribution")
        ' A usage-terms notice starting within the first six characters is removed through the end
        ' of its closing phrase. That phrase is searched from ten characters past the marker, and
        ' if it is missing the text is left unchanged.
        If iStart >= 0 AndAlso iStart <= 5 Then
            sText = " comply with these terms."
            i_Length = sAbstract.IndexOf(sText, iStart + 10)
            If i_Length > 0 Then sAbstract = sAbstract.Substring(i_Length + sText.Length).Trim()
        End If
        iStart = sAbstract.IndexOf("IOP Publishing Ltd")
        ' Unlike the chains above, each fallback here also runs when an earlier phrase was found
        ' past index 15, so the first phrase that starts within 15 characters wins. The text then
        ' restarts after the first ". " found from two characters past the marker.
        If iStart < 0 OrElse iStart > 15 Then iStart = sAbstract.IndexOf("Universita di Padova")
        If iStart < 0 OrElse iStart > 15 Then iStart = sAbstract.IndexOf("&  Pub.")
        If iStart < 0 OrElse iStart > 15 Then iStart = sAbstract.IndexOf("and  Pub.")
        If iStart < 0 OrElse iStart > 15 Then iStart = sAbstract.IndexOf("& Sons Ltd.")
        If iStart < 0 OrElse iStart > 15 Then iStart = sAbstract.IndexOf("&  Sons Ltd.")
        If iStart < 0 OrElse iStart > 15 Then iStart = sAbstract.IndexOf("ICES Journal ")
        If iStart >= 0 AndAlso iStart <= 15 Then
            i_Length = sAbstract.IndexOf(". ", iStart + 2)
            If i_Length > 0 Then sAbstract = sAbstract.Substring(i_Length + 1).Trim()
        End If

        ' J.Polym.Sci., Part A: Polym.Chem., Vol. 36,1133-1140 (1998)
        ' J.App.Polym.Sci.,Vol.62, 2171-2181(1996)
        iStart = sAbstract.IndexOf("J.Polym.Sci.,")
        ' A journal citation within the first 16 characters is skipped. The code looks for "10"
        ' from four characters past the marker up to index 39, then restarts at the next period
        ' after it. Periods are trimmed from both ends, then whitespace.
        If iStart < 0 Then iStart = sAbstract.IndexOf("J. Polym. Sci.")
        If iStart < 0 Then iStart = sAbstract.IndexOf("J.Appl.Polym.Sci.")
        If iStart < 0 Then iStart = sAbstract.IndexOf("J. Appl. Polym. Sci.")
        If iStart >= 0 AndAlso iStart <= 15 Then
            iLastIndex = sAbstract.IndexOf("10", iStart + 4)
            If iLastIndex > 0 AndAlso iLastIndex < 40 Then
                i_Length = sAbstract.IndexOf(".", iLastIndex + 1)
                If i_Length > 0 Then sAbstract = sAbstract.Substring(i_Length).Trim("."c).Trim()
            End If
        End If

        ' MANEY PUBLISHING, ADHESIVES LDT
        iStart = sAbstract.IndexOf("Maney & Son Ltd")
        If iStart < 0 Then iStart = sAbstract.IndexOf("Maney  &  Son Ltd")
        ' A notice within the first 21 characters is skipped up to the first period after a "20"
        ' found at index 40 or less. Without such a "20", the period search starts just after the
        ' marker. The kept text begins at that period.
        If iStart >= 0 AndAlso iStart <= 20 Then
            iLastIndex = sAbstract.IndexOf("20", iStart + 4)
            If iLastIndex < 0 OrElse iLastIndex > 40 Then iLastIndex = iStart
            i_Length = sAbstract.IndexOf(".", iLastIndex + 1)
            If i_Length > 0 Then sAbstract = sAbstract.Substring(i_Length).Trim()
        End If

        ' The three notices below share one pattern: the marker must start within the first six
        ' characters, and the closing phrase is searched from ten characters past it. The text
        ' then restarts right after that phrase.
        iStart = sAbstract.IndexOf("This is a work of the U.S. Government")
        If iStart >= 0 AndAlso iStart <= 5 Then
            sText = " copyrights may apply."
            i_Length = sAbstract.IndexOf(sText, iStart + 10)
            If i_Length > 0 Then sAbstract = sAbstract.Substring(i_Length + sText.Length).Trim()
        End If

        iStart = sAbstract.IndexOf("In accordance with 17 ")
        If iStart >= 0 AndAlso iStart <= 5 Then
            sText = " under US Law."
            i_Length = sAbstract.IndexOf(sText, iStart + 10)
            If i_Length > 0 Then sAbstract = sAbstract.Substring(i_Length + sText.Length).Trim()
        End If

        iStart = sAbstract.IndexOf(" public domain dedication.")
        If iStart >= 0 AndAlso iStart <= 5 Then
            sText = " copyrights may apply."
            i_Length = sAbstract.IndexOf(sText, iStart + 10)
            If i_Length > 0 Then sAbstract = sAbstract.Substring(i_Length + sText.Length).Trim()
        End If

        iStart = sAbstract.IndexOf("For permissions")
        If iStart < 0 Then iStart = sAbstract.IndexOf("For Permissions")
        If iStart < 0 Then iStart = sAbstract.IndexOf("No commercial use")
        If iStart < 0 Then iStart = sAbstract.IndexOf("No commercial re-use")
        If iStart < 0 Then iStart = sAbstract.IndexOf("Re-use permitted under")
        ' Permission and reuse lines count only at index 0 or 1. The leading sentence is dropped
        ' when its ". ", searched from ten characters in, falls within the first half. Because
        ' fallbacks run only when earlier phrases are absent, a "For permissions" later in the
        ' text stops the other phrases from being checked.
        If iStart = 0 Or iStart = 1 Then
            i_Length = sAbstract.IndexOf(". ", iStart + 10)
            If i_Length > 0 AndAlso i_Length <= sAbstract.Length / 2 Then sAbstract = sAbstract.Substring(i_Length + 1).Trim()
        End If

        ' Replace some common strings
        sText = "License and terms: see end of document."
        ' From here on, fixed phrases are deleted wherever they appear, mostly without trimming,
        ' so neighbouring spaces remain.
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")

        sText = "See rights and permissions."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")


        sText = "New York."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = "Springer-Verlag London Ltd."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")

        sText = "Elsevier Masson SAS."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = "Karger AG, Basel."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        ' "KGaA, Weinheim" is removed before the bare "KGaA" so the longer phrase disappears as a
        ' whole rather than leaving ", Weinheim".
        sText = "KGaA, Weinheim"
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = "KGaA"
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = "The authors have indicated no significant interest with commercial supporters."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = "y AEDV."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        ' This is removed everywhere, not only in trailers, so author citations inside the body
        ' lose it too.
        sText = " et al."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = "Entomol. Soc. Wash."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")

        sText = "AIP Publishing LLC."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")

        sText = "J. Mech. Eng. Rob. Res."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")

        sText = "Petersburg Polytechnic University."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = " & Pub. "
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")


        sText = "and Medicalhelplines.com Inc."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")


        sText = "A figure is presented."
        ' This phrase is trimmed, unlike the neighbouring replacements.
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "").Trim()

        sText = "This article has been peer-reviewed."
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")

        iStart = sAbstract.LastIndexOf("J Drugs Dermatol")
        ' Journal and editorial trailers from here on are cut only when they start in the last
        ' quarter: for 400 characters, at index 300 or later.
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()


        iStart = sAbstract.LastIndexOf("Lasers Surg.")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("This article is part of ")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("Graphic abstract:")
        ' These supplementary and graphical-abstract markers use the looser midpoint threshold
        ' instead of the last quarter.
        If iStart > 0 AndAlso iStart >= sAbstract.Length / 2 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("Supplement information:")
        If iStart > 0 AndAlso iStart >= sAbstract.Length / 2 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("Electronic supplementary material ")
        If iStart > 0 AndAlso iStart >= sAbstract.Length / 2 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf(". J ")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("POLYM. ENG. SCI.")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("POLYM. COMPOS.")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("Bone Marrow Transplantation")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("Journal of Fish Biology")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("Journal compilation")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("Received ")
        ' A "Received " line is cut only if "accepted" also appears somewhere in the text, not
        ' necessarily after it.
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 AndAlso sAbstract.LastIndexOf("accepted") >= 0 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("To cite this article:")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("See editorial by ")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        ' As about transplantation journals:
        iStart = sAbstract.LastIndexOf("Liver Transplantation ")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("Liver Transpl ")
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        iStart = sAbstract.LastIndexOf("Keywords")
        ' A "Keywords" heading in the last quarter is cut along with everything after it.
        If iStart > 0 AndAlso iStart >= sAbstract.Length * 3 / 4 Then sAbstract = sAbstract.Substring(0, iStart).Trim()

        sText = "fromthe"
        ' Run-together word pairs are deleted outright rather than split, so both words vanish
        ' from the text.
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        'PNAS (16091744)
        sText = "herewe"
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = "aswell"
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = "showthat"
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = "BackgroundThe"
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")
        sText = "This journal is"
        If sAbstract.IndexOf(sText) >= 0 Then sAbstract = sAbstract.Replace(sText, "")

        iStart = sAbstract.IndexOf(" Copyrigh")
        ' IndexOf takes the first " Copyrigh", which also matches longer forms. The tail is cut
        ' only if that first match lies in the last fifth (4 * Length / 5).
        If iStart >= 0 AndAlso iStart >= 4 * sAbstract.Length / 5 Then
            sAbstract = sAbstract.Substring(0, iStart).Trim()
        End If

        ' Febs Letters
        iStart = sAbstract.IndexOf("ickiego.")
        ' A marker in the first third ends a lead-in that is dropped up to the next ". " at or
        ' after the marker.
        If iStart >= 0 AndAlso iStart <= sAbstract.Length / 3 Then
            i_Length = sAbstract.IndexOf(". ", iStart)
            If i_Length > 0 Then sAbstract = sAbstract.Substring(i_Length + 1).Trim()
        End If

        iStart = sAbstract.IndexOf(" figs, ")
        ' A " figs, " note counts only within the last ten characters, and the text is cut just
        ' before it.
        If iStart >= 0 AndAlso iStart >= sAbstract.Length - 10 Then
            sAbstract = sAbstract.Substring(0, iStart).Trim()
        End If
    End Sub


    ''' <summary>
    ''' Removes a publisher line from the tail or the head. Returns True only on the three cutting
    ''' paths. Blanking the text at the second step still ends in False, because the last search
    ''' finds nothing in an empty string.
    ''' </summary>
    Private Function b_RemovePublisherStatement(ByRef sAbstract As String) As Boolean

        Dim iStart As Integer
        Dim iLastIndex As Integer

        iStart = sAbstract.LastIndexOf("Published with license by")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("Published by ")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf("Communicated by ")
        ' A phrase in the last quarter truncates the text, and iStart - 1 also drops the preceding
        ' character. Example: length 400 with the marker at 320 keeps indices 0 to 318.
        If iStart > 3 * sAbstract.Length / 4 Then
            'prevent deletion of the whole abstract
            sAbstract = sAbstract.Substring(0, iStart - 1)
            Return True
        End If
        iStart = sAbstract.LastIndexOf("Published with ")
        ' Each fallback replaces a result that is missing or past index 50, yet the final test
        ' accepts up to 60. So only the last phrase searched can qualify when it starts between 51
        ' and 60.
        If iStart < 0 OrElse iStart > 50 Then iStart = sAbstract.LastIndexOf("Published by ")
        If iStart < 0 OrElse iStart > 50 Then iStart = sAbstract.LastIndexOf("Published under exclusive license")
        If iStart >= 0 AndAlso iStart <= 60 Then
            ' The sentence end is searched from 11 characters past the marker. The kept text
            ' starts at the space after it and is trimmed.
            iLastIndex = sAbstract.IndexOf(". ", iStart + 11)
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length Then
                sAbstract = sAbstract.Substring(iLastIndex + 1).Trim()
                Return True
            Else
                'only starts with "Published with" without subsequent abstract text
                sAbstract = ""
            End If
        End If

        iStart = sAbstract.LastIndexOf(" published by ")
        ' A lowercase phrase in the first quarter marks a leading publisher sentence, which is
        ' dropped through its ". ".
        If iStart >= 0 AndAlso iStart <= sAbstract.Length / 4 Then
            iLastIndex = sAbstract.IndexOf(". ", iStart + 11)
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length Then
                sAbstract = sAbstract.Substring(iLastIndex + 1).Trim()
                Return True
            End If
        End If
        Return False
    End Function

    Private Function b_RemoveCopyrightStatementWithOutC(ByRef sAbstract As String) As Boolean
        '   Copyright (c) 1999 Wiley-Liss, Inc., A Wiley Company
        '   Elsevier Inc.
        '   Published by National Research Council of Canada
        Dim iStart As Integer
        Dim iLastIndex As Integer
        Dim sText As String

        iStart = sAbstract.LastIndexOf("Author(s) retain copyright")
        ' Only a notice at index 0 or 1 is handled. The text restarts after the licence phrase, or
        ' after the first ". " when that phrase is missing.
        If iStart = 0 Or iStart = 1 Then
            sText = "publication license"
            iLastIndex = sAbstract.IndexOf(sText)
            If iLastIndex > 0 Then
                sAbstract = sAbstract.Substring(iLastIndex + sText.Length).Trim()
            Else
                'remove the sentence containing "Author(s) retain copyright"
                iLastIndex = sAbstract.IndexOf(". ")
                If iLastIndex > 0 Then
                    sAbstract = sAbstract.Substring(iLastIndex + 1).Trim()
                End If
            End If
        End If
        iStart = sAbstract.LastIndexOf("Copyright")
        If iStart > 3 * sAbstract.Length / 4 Then
            'prevent deletion of the whole abstract
            sAbstract = sAbstract.Substring(0, iStart - 1)
            Return True
        ElseIf iStart >= 0 And iStart < 10 Then
            ' "Copyright" found at the beginning of the abstract
            iLastIndex = sAbstract.IndexOf(".")
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length Then
                sAbstract = sAbstract.Substring(iLastIndex + 1)
                Return True
            End If
        ElseIf iStart > 0 Then
            sText = "All rights reserved."
            iLastIndex = sAbstract.IndexOf(sText, iStart)
            If iLastIndex > 0 Then sAbstract = sAbstract.Substring(0, iStart) & sAbstract.Substring(iLastIndex + sText.Length)
        End If

        iStart = sAbstract.LastIndexOf("copyright")
        If iStart > 3 * sAbstract.Length / 4 Then
            'prevent deletion of the whole abstract
            sAbstract = sAbstract.Substring(0, iStart - 1)
            Return True
        ElseIf iStart >= 0 And iStart < 10 Then
            ' The lowercase form requires a period followed by a space, unlike the capitalised
            ' block above.
            iLastIndex = sAbstract.IndexOf(". ")
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length Then
                ' "copyright" found at the beginning of the abstract
                sAbstract = sAbstract.Substring(iLastIndex + 1)
                Return True
            End If
        End If
        iStart = sAbstract.LastIndexOf("copyright The Author")
        'Oxford University text
        If iStart > sAbstract.Length / 2 Then
            sAbstract = sAbstract.Substring(0, iStart - 1)
            Return True
        ElseIf iStart >= 0 And iStart < 10 Then
            ' "copyright" found at the beginning of the abstract
            iLastIndex = sAbstract.IndexOf(".")
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length Then
                sAbstract = sAbstract.Substring(iLastIndex + 1)
                Return True
            End If
        End If
        'Springer-Verlag
        iStart = sAbstract.LastIndexOf("Springer-Verlag ")
        ' A final publisher-name mention in the last quarter truncates the tail.
        If iStart > 3 * sAbstract.Length / 4 Then
            'prevent deletion of the whole abstract
            sAbstract = sAbstract.Substring(0, iStart - 1)
            Return True
        End If
        iStart = sAbstract.LastIndexOf(" (C) ")
        If iStart < 0 Then iStart = sAbstract.LastIndexOf(" (c) ")
        ' Note the >= here: a bracketed c-mark starting exactly at three quarters of the length
        ' also truncates.
        If iStart >= 3 * sAbstract.Length / 4 Then
            'prevent deletion of the whole abstract
            sAbstract = sAbstract.Substring(0, iStart - 1)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Handles notices that use the © sign. When the sign is the first or second character, known
    ''' closing phrases are tried in order, each only when it starts in the first half. The text
    ''' restarts after the first phrase found, otherwise after a sentence end. A © in the second
    ''' half truncates the tail. Returns True on each cut. Blanking, or a © between index 2 and the
    ''' midpoint, gives False.
    ''' </summary>
    Private Function b_RemoveCopyrightStatementWithC(ByRef sAbstract As String) As Boolean
        Dim iStart As Integer
        Dim iStart1 As Integer
        Dim iStart2 As Integer
        Dim iLastIndex As Integer
        Dim sText As String


        '   Copyright (c) 1999 Wiley-Liss, Inc., A Wiley Company
        iStart = sAbstract.IndexOf("©")
        If iStart = 0 OrElse iStart = 1 Then

            sText = "All rights reserved."
            iLastIndex = sAbstract.IndexOf(sText)
            ' The phrase must start in the first half of the text, which bounds how much of the
            ' text this cut can consume.
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                sAbstract = sAbstract.Substring(iLastIndex + sText.Length).Trim()
                Return True
            End If
            sText = "All Rights Reserved."
            iLastIndex = sAbstract.IndexOf(sText)
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                sAbstract = sAbstract.Substring(iLastIndex + sText.Length).Trim()
                Return True
            End If
            sText = "All rights reserved "
            iLastIndex = sAbstract.IndexOf(sText)
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                sAbstract = sAbstract.Substring(iLastIndex + sText.Length).Trim()
                Return True
            End If
            '   "© 2010 Treatments in Endocrinology."
            sText = "All right reserved."
            iLastIndex = sAbstract.IndexOf(sText)
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                sAbstract = sAbstract.Substring(iLastIndex + sText.Length).Trim()
                Return True
            End If
            'symbol found as the first one: © 2005 Wiley-Liss, Inc.
            'and also © 2007 The Society of Synthetic Organic Chemistry, Japan.
            iStart2 = sAbstract.IndexOf(" Wiley ")
            ' The publisher-specific group below runs only when the name searched here occurs with
            ' a space on each side.
            If iStart2 > 0 Then
                iStart1 = sAbstract.IndexOf(" on behalf of ")
                ' The " on behalf of " test has no position limit: the text restarts after the
                ' first period following it, wherever that is.
                If iStart1 > 0 Then
                    iLastIndex = sAbstract.IndexOf(".", iStart1)
                    If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length Then
                        sAbstract = sAbstract.Substring(iLastIndex + 1)
                        Return True
                    End If
                End If
                sText = "Wiley Periodicals, Inc."
                'as in © 2004 Wiley Periodicals, Inc.
                iLastIndex = sAbstract.IndexOf(sText)
                ' This phrase is treated as a trailer instead. When it starts past the midpoint,
                ' the tail from it is cut. A result of -1 never passes.
                If iLastIndex > sAbstract.Length / 2 Then
                    sAbstract = sAbstract.Substring(0, iLastIndex).Trim()
                    Return True
                End If

                sText = " Sons Ltd"
                iLastIndex = sAbstract.IndexOf(sText)
                If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                    sAbstract = sAbstract.Substring(iLastIndex + sText.Length).Trim()
                    Return True
                End If
                sText = " Sons, Ltd"
                'e.g. Copyright  2001 John Wiley  & Sons, Ltd.
                iLastIndex = sAbstract.IndexOf(sText)
                If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                    sAbstract = sAbstract.Substring(iLastIndex + sText.Length).Trim()
                    Return True
                End If
                'e.g ©2012 Wiley Periodicals, Inc., A Wiley Company
                sText = "Periodicals, Inc.,"
                iLastIndex = sAbstract.IndexOf(sText)
                ' The phrase itself must start in the first half, but the cut is at the first ". "
                ' at least ten characters past it, which may lie further on.
                If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                    iLastIndex = sAbstract.IndexOf(". ", iLastIndex + 10)
                    If iLastIndex > 0 Then
                        sAbstract = sAbstract.Substring(iLastIndex + 1).Trim()
                        Return True
                    End If
                End If
            End If

            ' This group runs only when the name appears after index 0. Its first two cuts are not
            ' trimmed, so the result can begin with a space.
            If sAbstract.IndexOf(" Springer") > 0 Then
                sText = "art of Springer Nature."
                iLastIndex = sAbstract.IndexOf(sText)
                If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                    sAbstract = sAbstract.Substring(iLastIndex + sText.Length)
                    Return True
                End If
                ' Springer, New York a Part of Springer Nature.
                sText = "New York"
                ' A search for the city name alone matches anywhere in the first half, not only
                ' inside the publisher line.
                iLastIndex = sAbstract.IndexOf(sText)
                If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                    sAbstract = sAbstract.Substring(iLastIndex + sText.Length)
                    Return True
                End If
                sText = " Springer Nature B.V."
                iLastIndex = sAbstract.IndexOf(sText)
                If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                    sAbstract = sAbstract.Substring(iLastIndex + sText.Length).Trim()
                    Return True
                End If
            End If

            sText = "Elsevier B.V."
            iLastIndex = sAbstract.IndexOf(sText)
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                sAbstract = sAbstract.Substring(iLastIndex + sText.Length).Trim()
                Return True
            End If

            sText = "Comm. Corp."
            iLastIndex = sAbstract.IndexOf(sText)
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length / 2 Then
                sAbstract = sAbstract.Substring(iLastIndex + sText.Length).Trim()
                Return True
            End If

            ' Fallback: drop the first sentence. If the first ". " is within nine characters and
            ' not near the end, it is skipped and the next one is used. Example: "© 2010. X Inc.
            ' Text" has ". " at 6, so the cut keeps " Text" from index 14.
            iLastIndex = sAbstract.IndexOf(". ")
            If iLastIndex >= 0 AndAlso iLastIndex < 9 AndAlso iLastIndex < sAbstract.Length - 3 Then
                'found at the beginning of the abstract sentence
                iLastIndex = sAbstract.IndexOf(". ", iLastIndex + 1)
            End If
            If iLastIndex > 0 AndAlso iLastIndex < sAbstract.Length Then
                sAbstract = sAbstract.Substring(iLastIndex + 1)
                Return True
            Else
                ' With no usable sentence end, the whole text is blanked and the function returns
                ' False.
                sAbstract = ""
                If sAbstract.IndexOf("All rights reserved.") >= 0 Then
                    sAbstract = sAbstract.Replace("All rights reserved.", "").Trim
                End If
            End If
        ElseIf iStart > 0 Then
            ' A © past the midpoint truncates the text, also dropping the character before the
            ' sign.
            If iStart > sAbstract.Length / 2 Then
                sAbstract = sAbstract.Substring(0, iStart - 1)
                Return True
            End If

        End If
        Return False
    End Function


    ''' <summary>
    ''' Maps a date string to a bucket key. Level 0 gives year-01-01, level 1 gives year-month-01,
    ''' and level 2 returns the input unchanged. A null value or one shorter than four characters
    ''' yields "1901". sDate is only read, never changed.
    ''' </summary>
    Private Function s_StandardiseBibliometricDate(ByRef sDate As String, ByVal iAggregationLevel As Integer) As String

        Dim sArray() As String

        Dim iChar As Integer
        If sDate Is Nothing OrElse sDate.Length < 4 Then Return "1901"   ' to be removed at the next sort

        If iAggregationLevel = 2 Then Return sDate

        iChar = sDate.IndexOf(" ")
        ' A dash takes precedence over any other separator, and the first part is taken as the
        ' year: "2009-10-07" gives "2009-01-01" at level 0 and "2009-10-01" at level 1.
        If sDate.IndexOf("-") >= 0 Then
            ' 2009-10-07
            sArray = sDate.Split("-")
        Else
            ' The timestamp form needs a slash and a colon after the first space. The date part is
            ' split on slashes, the third field becomes the year and the second the month:
            ' "5/10/2015 01:38:21" gives "2015-10-01" at level 1. A two-digit year stays two
            ' digits, so "5/10/15 01:38:21" gives "15-01-01" at level 0.
            If iChar > 0 AndAlso sDate.IndexOf("/") > 0 AndAlso sDate.IndexOf(":") > iChar Then
                ' Standard case: (5/10/15 01:38:21) (5/10/2015 01:38:21)
                sArray = sDate.Substring(0, iChar).Split("/")
                If iAggregationLevel = 0 Then
                    Return sArray(2) & "-01-01"
                ElseIf iAggregationLevel = 1 AndAlso UBound(sArray) >= 1 Then
                    Return sArray(2) & "-" & sArray(1) & "-01"
                End If
            Else
                ' Space-separated dates take the first word as the year, and the month stays as
                ' written: "1998 Apr" gives "1998-Apr-01" at level 1.
                If iChar >= 0 Then
                    ' "20 Apr - Dec, 1998", "Nov.28-Dec.1, 1990"
                    sArray = sDate.Split(" ")
                ElseIf sDate.IndexOf("/") >= 0 Then
                    ' Slash-only dates take the last field as the year and the one before it as
                    ' the month: "10/2015" gives "2015-10-01" at level 1.
                    sArray = sDate.Split("/")
                    If iAggregationLevel = 0 Then
                        Return sArray(UBound(sArray)) & "-01-01"
                    ElseIf iAggregationLevel = 1 AndAlso UBound(sArray) >= 1 Then
                        Return sArray(UBound(sArray)) & "-" & sArray(UBound(sArray) - 1) & "-01"
                    End If
                Else
                    ' With no separator, the first four characters are returned as they are, at
                    ' any level.
                    Return sDate.Substring(0, 4)
                End If
            End If
        End If
        ' Levels other than 0 and 1, and level 1 with a single field, get the year-only key built
        ' from the first field.
        If iAggregationLevel = 0 Then
            Return sArray(0) & "-01-01"
        ElseIf iAggregationLevel = 1 AndAlso UBound(sArray) >= 1 Then
            Return sArray(0) & "-" & sArray(1) & "-01"
        Else
            Return sArray(0) & "-01-01"
        End If
    End Function

    ''' <summary>
    ''' Joins the chosen columns of one row. The optional required list works as a gate: if any
    ''' listed column is shorter than 20 characters or contains the no-abstract phrase, the empty
    ''' string is returned. The default count of -1 skips the gate. Both index arrays are read from
    ''' position 1, matching what MakeListOfNumbersInText fills.
    ''' </summary>
    Public Function s_JoinColumns(ByRef sData() As String, ByRef iNumberList() As Integer, ByRef iNumberListCount As Integer, ByVal sSeparator As String, Optional ByRef iNumberListMustBeNonEmpty() As Integer = Nothing, Optional ByRef iNumberListMustBeNonEmptyCount As Integer = -1) As String
        'always returns a possible blank string
        Dim i As Integer

        ' b_First records whether a value has been written, so the separator goes only between
        ' columns.
        Dim b_First As Boolean

        For i = 1 To iNumberListMustBeNonEmptyCount
            If sData(iNumberListMustBeNonEmpty(i)).Length < 20 Then Return ""
            If sData(iNumberListMustBeNonEmpty(i)).IndexOf("o abstract available") >= 0 Then Return ""
        Next

        For i = 1 To iNumberListCount
            ' Indices past the end of the row are skipped. If none is in range, the function
            ' returns Nothing because no value is ever assigned. Empty column values are still
            ' joined, which produces adjacent separators.
            If iNumberList(i) <= UBound(sData) Then
                If Not b_First Then
                    s_JoinColumns = sData(iNumberList(i))
                    b_First = True
                Else
                    s_JoinColumns = s_JoinColumns & sSeparator & sData(iNumberList(i))
                End If
            End If
        Next i

    End Function

    ''' <summary>
    ''' Parses a separated list of numbers into a 1-based Integer array plus a count, adding iOffset
    ''' to each. The array is sized two beyond the highest part index, so slot 0 stays unused and
    ''' every entry fits.
    ''' </summary>
    Public Sub MakeListOfNumbersInText(ByRef sNumberList As String, ByRef sSeparator As String, ByVal iOffset As Integer, ByRef iNumberList() As Integer, ByRef iNumberListCount As Integer)

        Dim sArray() As String
        Dim i As Integer

        sArray = sNumberList.Split(sSeparator)
        ReDim iNumberList(UBound(sArray) + 2)

        iNumberListCount = 0

        For i = 0 To UBound(sArray)
            ' Blank parts are skipped. Val reads the leading numeric prefix, so "3x" counts as 3
            ' and "x" as 0, and CInt rounds halves to even. Example: "1,3,,5" with offset -1 gives
            ' 0, 2, 4 and a count of 3.
            If Not sArray(i).Trim = "" Then
                iNumberListCount = iNumberListCount + 1
                Try
                    iNumberList(iNumberListCount) = CInt(Val(sArray(i)) + iOffset)
                Catch ex As Exception
                    iNumberListCount = iNumberListCount - 1
                End Try
            End If
        Next

    End Sub

End Module
