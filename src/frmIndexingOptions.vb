' Shows and edits indexing options that live in shared global flags and counters. Load copies
' those globals into the controls, reports how many XML files the project's time series folder
' holds and their total size, and locks the word-processing choices once a vocabulary exists. OK
' copies the control states back into the same globals and then calls SaveRSSIndexingOptionsFile,
' while Cancel ends the whole application. The date text boxes share one calendar, and two flags
' record which box it is filling.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmIndexingOptions
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Read only by the OK and Cancel handlers to decide whether to ask for confirmation.
    ''' </summary>
    Dim bgChangesMade As Boolean
    ''' <summary>
    ''' Set True only as the last step of Load, so the checked-change handlers for the grouping
    ''' options can tell Load's own assignments apart from user clicks.
    ''' </summary>
    Dim bgFullyLoaded As Boolean = False
    ''' <summary>
    ''' Set by clicking one of the date boxes, and at most one of these flags is True; if neither is
    ''' set, calendar changes are ignored.
    ''' </summary>
    Dim bgPickingStartDate As Boolean
    Dim bgPickingEndDate As Boolean = False
    ''' <summary>
    ''' Read only in Load, so it must be assigned before the form loads to affect the sentiment
    ''' checkbox.
    ''' </summary>
    Public sgIndexingOptionsDefaultLanguage As String = ""

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        If bgChangesMade = True Then
            ' With YesNoCancel, both No and Cancel keep the form open.
            If MsgBox("You seem to have made changes. Cancelling these form will discard all your changes. Are you sure you wish to do this?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        ' The wait cursor and DoEvents let the cursor repaint before End terminates the entire
        ' program, not just this form.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        End

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        If bgChangesMade = True Then
            ' Only Yes continues, and nothing is written back to the globals if the user declines.
            If MsgBox("You seem to have made changes. These will only apply to any NEW indexes you build or add to the current project. Are you sure you wish to do this?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        ' Two radio buttons map to two flags, so choosing optNone leaves both False.
        bgBasicStemmingNoPlurals = optBasicStemmingNoPlurals.Checked
        bgPorterWordStemming = optPorterWordStemming.Checked
        bgIgnoreWordsContainingNumbers = chkIgnoreWordsContainingNumbers.Checked
        bgIgnoreEscapedWords = chkIgnoreEscapedWords.Checked
        bgRemovePunctuationFromWords = chkRemovePunctuationFromWords.Checked
        bgSplitWordsAtApostrophes = Me.chkSplitWordsAtApostrophes.Checked
        bgIgnoreWordsContainingURLs = chkIgnoreWordsContainingURLs.Checked
        bgOnlyIndexWordsContainingASCIICharacters = chkOnlyIndexWordsContainingASCIICharacters.Checked
        bgIndexWordsContainingNonUKASCIICharacters = chkIncludeIndexExtendedAlphabet.Checked
        bgIndexUpToLastDay = chkIndexUpToLastDay.Checked
        bgNeverFilterFeedsByDate = chkNoDateSort.Checked
        bgFilterNonASCIIFromTimeSeriesFile = chkFilterNonASCIIFromTimeSeriesFile.Checked

        ' All grouping flags are cleared first and then set from the checked options; grouping by
        ' day has no flag of its own and is saved as all three False with minutes 0.
        bgSplitDataByHour = False
        bgSplitByYear = False
        bgSplitByMonth = False
        If optGroupByHour.Checked = True Then bgSplitDataByHour = True
        If optGroupByYear.Checked = True Then bgSplitByYear = True
        If optGroupByMonth.Checked = True Then bgSplitByMonth = True
        igSplitDataByMinutes = 0
        ' Val reads the leading number, so "15abc" gives 15 and an empty box gives 0.
        If optGroupByMinutes.Checked = True Then igSplitDataByMinutes = Val(txtMinutes.Text)

        bgIncludeAtAndHashAtWordStart = chkIncludeHashAt.Checked
        bgFilterOutDuplicateItems = chkFilterOutDuplicateItems.Checked
        bgFilterOutDuplicateItemsWithTheSameAuthor = chkFilterOutDuplicateItemsWithTheSameAuthor.Checked

        bgUseRealSentimentAnalysis = chkIncludeSentimentAnalysis.Checked

        SaveRSSIndexingOptionsFile()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Treats each XML file as one day. For example, three files of 1024, 2048 and 512 bytes give 3
    ''' days and 3584 / 1024 = 3.5 KB. Any error, such as a missing folder, is swallowed and leaves
    ''' both ByRef arguments unchanged.
    ''' </summary>
    Public Sub DaysAndFileSize(ByRef iNumberOfDays As Integer, ByRef fTotalFileSizeKBytes As Double)
        Try

            ' looks at all XML files in time series folder
            ' gets file size and number of days

            ' first to the number of days:
            Dim sTimeSeriesFolder As String = sgRSSDataFolder & sgActiveProject & "time series"

            Dim sXMLFiles() As String = System.IO.Directory.GetFiles(sTimeSeriesFolder, "*.xml")

            ' UBound of an empty array is -1, so an empty folder gives 0 days.
            iNumberOfDays = UBound(sXMLFiles) + 1

            Dim fi As System.IO.FileInfo

            Dim dTotalFileSize As Double

            For i As Integer = 0 To UBound(sXMLFiles)
                fi = New System.IO.FileInfo(sXMLFiles(i))
                dTotalFileSize += fi.Length
            Next i

            fTotalFileSizeKBytes = (dTotalFileSize / 1024)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub frmIndexingOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim iDays As Integer
        Dim fKb As Double

        ' If the scan fails, these locals keep their default value of 0 for both labels.
        Call DaysAndFileSize(iDays, fKb)

        lblDaysOfData.Text = iDays & " days"
        ' Format "0" rounds to a whole number, so 3.5 is shown as a whole number of Kb.
        lblKbData.Text = Format(fKb, "0") & " Kb"

        ' Basic stemming takes precedence when both stemming flags are True.
        If bgBasicStemmingNoPlurals = True Then
            optBasicStemmingNoPlurals.Checked = True
        Else
            If bgPorterWordStemming = True Then
                optPorterWordStemming.Checked = True
            Else
                optNone.Checked = True
            End If
        End If

        ' only default is check if any comments files exist
        Try

            ' If any comments file exists, day grouping is forced and hour grouping is disabled. A
            ' saved minutes value or month or year flag further down can still change the selected
            ' grouping.
            If System.IO.Directory.Exists(sgRSSDataFolder & sgActiveProject & "raw data") = True Then
                Dim sCommentsFiles() As String = System.IO.Directory.GetFiles(sgRSSDataFolder & sgActiveProject & "raw data" & "\", "*comments.txt")
                If sCommentsFiles Is Nothing = False Then
                    If UBound(sCommentsFiles) >= 0 Then
                        optGroupByDay.Checked = True
                        optGroupByHour.Enabled = False
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        chkIgnoreWordsContainingNumbers.Checked = bgIgnoreWordsContainingNumbers
        chkIgnoreEscapedWords.Checked = bgIgnoreEscapedWords
        chkRemovePunctuationFromWords.Checked = bgRemovePunctuationFromWords
        chkIgnoreWordsContainingURLs.Checked = bgIgnoreWordsContainingURLs
        chkOnlyIndexWordsContainingASCIICharacters.Checked = bgOnlyIndexWordsContainingASCIICharacters
        chkIncludeIndexExtendedAlphabet.Checked = bgIndexWordsContainingNonUKASCIICharacters
        chkFilterNonASCIIFromTimeSeriesFile.Checked = bgFilterNonASCIIFromTimeSeriesFile

        chkIncludeHashAt.Checked = bgIncludeAtAndHashAtWordStart

        ' For example, 3 days before plus 4 days after gives "The most recent 7 days will not be
        ' indexed yet."
        lblDaysToIgnore.Text = "The most recent " & CStr(igDaysBeforeFeedToCollect + igDaysAfterFeedToCollect) & " days will not be indexed yet."

        ' don't allow them to change indexing parameters if there is already an index
        If igVocabTotalWords > 0 Then
            Me.Text = "An index already exists - indexing options cannot be changed"
            ' Only the word-processing controls are disabled; grouping, duplicate filtering and
            ' sentiment stay editable.
            optBasicStemmingNoPlurals.Enabled = False
            optPorterWordStemming.Enabled = False
            optNone.Enabled = False
            chkIgnoreWordsContainingNumbers.Enabled = False
            chkIgnoreEscapedWords.Enabled = False
            chkRemovePunctuationFromWords.Enabled = False
            chkIgnoreWordsContainingURLs.Enabled = False
            chkOnlyIndexWordsContainingASCIICharacters.Enabled = False
            chkIncludeIndexExtendedAlphabet.Enabled = False

        End If

        ' A positive minutes value takes priority over every other grouping.
        If igSplitDataByMinutes > 0 Then
            optGroupByMinutes.Checked = True
            txtMinutes.Text = CStr(igSplitDataByMinutes)
        Else
            txtMinutes.Text = ""
            ' Hour grouping is restored only if the comments-file check above left it enabled.
            If bgSplitDataByHour = True AndAlso optGroupByHour.Enabled = True Then
                optGroupByHour.Checked = True
            Else
                optGroupByDay.Checked = True
            End If

            ' The academic research version always selects month grouping, whatever flag was
            ' saved.
            If bgSplitByMonth = True OrElse bgAcademicResearchVersion = True Then
                optGroupByMonth.Checked = True
            End If

            ' Year is assigned last, so it is the final check made when both the month and year
            ' flags are set.
            If bgSplitByYear = True Then
                optGroupByYear.Checked = True
            End If

        End If

        ' A missing language leaves the checkbox as it is, and any language other than "en" (in
        ' any case) unchecks it.
        If sgIndexingOptionsDefaultLanguage <> "" Then
            If sgIndexingOptionsDefaultLanguage.ToLower <> "en" Then
                chkIncludeSentimentAnalysis.Checked = False
            End If
        End If

        If bgCompulsoryAnonymityVersion = True Then
            chkIncludeSentimentAnalysis.Checked = False
        End If

        Me.Text = sgActiveProject & "Indexing options"
        bgFullyLoaded = True

        ' Sizes the form to end just past the OK button, with fixed margins of 56 pixels below and
        ' 36 to the right.
        Me.Height = (cmdOK.Location.Y + cmdOK.Height) + 56
        Me.Width = (cmdOK.Location.X + cmdOK.Width) + 36

    End Sub


    ''' <summary>
    ''' Applies a fixed preset of four settings; the user can still change them before pressing OK.
    ''' </summary>
    Private Sub chkSetSpinn3rOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSetSpinn3rOptions.Click
        optGroupByDay.Checked = True
        chkFilterNonASCIIFromTimeSeriesFile.Checked = True
        chkIncludeHashAt.Checked = False
        chkFilterOutDuplicateItems.Checked = True
    End Sub

    ''' <summary>
    ''' Values above 60 are rejected and keep focus in the box; values from 1 to 60 select minute
    ''' grouping, and 0 or non-numeric text (Val gives 0) falls back to hour grouping.
    ''' </summary>
    Private Sub txtMinutes_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMinutes.Validating
        Try
            If Val(txtMinutes.Text) > 60 Then
                MsgBox("Number of minutes must be up to 60")
                e.Cancel = True
            Else
                If Val(txtMinutes.Text) > 0 Then
                    optGroupByMinutes.Checked = True
                Else
                    optGroupByHour.Checked = True
                End If
            End If
        Catch ex As Exception
            MsgBox("Number of minutes must be a whole number that divides into 60")
            e.Cancel = True
        End Try

    End Sub


    ''' <summary>
    ''' The bgFullyLoaded check keeps Load's own selection of minute grouping from showing this
    ''' prompt.
    ''' </summary>
    Private Sub optGroupByMinutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGroupByMinutes.CheckedChanged
        If optGroupByMinutes.Checked = True AndAlso bgFullyLoaded = True Then
            MsgBox("Please enter a number of minutes from 1 to 30, that divides exactly into 60")
        End If
    End Sub

    ''' <summary>
    ''' The advanced groups are revealed one way only; nothing in the form hides them again.
    ''' </summary>
    Private Sub cmdShowAdvancedOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdShowAdvancedOptions.Click
        grpMainAdvancedOptions.Visible = True
        grpAdvancedOptions.Visible = True
        cmdShowAdvancedOptions.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the shared calendar for the start date and clears the end-date flag so only one box is
    ''' filled.
    ''' </summary>
    Private Sub txtFirstDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFirstDate.Click
        mcdCalendarPick.Visible = True
        bgPickingStartDate = True
        bgPickingEndDate = False
        Me.Text = "Select start date"
    End Sub

    ''' <summary>
    ''' Same as the start-date box, with the flags reversed.
    ''' </summary>
    Private Sub txtLastDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLastDate.Click
        mcdCalendarPick.Visible = True
        bgPickingStartDate = False
        bgPickingEndDate = True
        Me.Text = "Select end date"
    End Sub

    Private Sub mcdCalendarPick_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles mcdCalendarPick.DateChanged
        If bgPickingStartDate = True Then
            ' Under Option Strict Off, the selected Date is converted implicitly to text in the
            ' current culture's format.
            txtFirstDate.Text = mcdCalendarPick.SelectionStart
        ElseIf bgPickingEndDate = True Then
            txtLastDate.Text = mcdCalendarPick.SelectionStart
        End If
    End Sub

End Class
