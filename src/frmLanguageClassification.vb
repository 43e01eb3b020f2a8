Option Strict Off
Option Explicit On

Friend Class frmLanguageClassification
	Inherits System.Windows.Forms.Form
    '=========================================================================
    'Gets IDs and vectors of all classified items, then sends the arrays to parsing and then does the classification
    Dim igClassifiedItemID() As Integer
    ''' <summary>
    ''' These arrays are filled by LoadLanguageClassificationArraysForItems when a classification
    ''' file is loaded.
    ''' </summary>
    Dim igItemClassification() As Integer
    Dim igTotalClassifiedItems As Integer
    '=========================================================================

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmLanguageClassification
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmLanguageClassification
        Get
            ' A disposed instance is replaced, so closing the form does not leave a dead default
            ' instance.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' This flag tells the constructor to register itself as the default instance.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmLanguageClassification()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmLanguageClassification)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The constructor parents the form to the MDI window and shows both, so creating an
        ' instance also displays it.
        Me.MdiParent = mdiMain.DefInstance
        mdiMain.DefInstance.Show()
        Me.Show()
    End Sub

    Private Sub frmLanguageClassification_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        txtAboutClassification.Text = s_AboutLanguageBigramsCalculation()
        Dim sYNmsg As String
        ' The global arrays are loaded only while the last used item ID is still 0. The To box
        ' then defaults to that last ID.
        If igLastFeedItemIDUsed = 0 Then LoadTimeSeriesGlobalArrays()
        txtToID.Text = Format(igLastFeedItemIDUsed, "")

        sYNmsg = "In order to use the language classifier, you must first create a file that lists the IDs and languages of many items, at least 10 items per language." & vbCrLf & vbCrLf & lblClass1.Text & vbCrLf & vbCrLf & lblClass2.Text & vbCrLf & vbCrLf & lblClass3.Text & vbCrLf & vbCrLf & "Do you have a file already, and do you wish to load it now?"
        ' The prompt appears only while no language classes are loaded. This is the same state in
        ' which the classify buttons start disabled.
        If igLanguageClassLast = 0 Then
            If MsgBox(sYNmsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' The handler is called directly, so the file dialog opens during form Load.
                cmdLoadLanguageClasses_Click(cmdLoadLanguageClasses, New System.EventArgs())
            Else
                MsgBox("The language options screen will be shown now, but you will not be able to do anything with it until you create and load the list of classifications.")
            End If


        End If
	End Sub

	Private Sub cmdClassifyAllIDsInTheAboveRange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClassifyAllIDsInTheAboveRange.Click
		Dim iFromID As Integer
		Dim iToID As Integer
		Dim dMinVectorLength As Double
		Dim dMinAgreement As Double
        Dim iMaxBigramsToUse As Integer
        Dim iReportingMode As Integer
        Dim sClassificationSimilarityArffFilename As String
        Dim fMinProportionToReport As Single

        sfdSaveFile.Title = "Enter a NEW filename for the classification results."
        sfdSaveFile.InitialDirectory = sgRSSDataFolder & sgActiveProject
        sfdSaveFile.FileName = txtFromID.Text & "-" & txtToID.Text & ".txt"
        If sfdSaveFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
		If sfdSaveFile.FileName = "" Then Exit Sub
		
		If System.IO.File.Exists(sfdSaveFile.FileName) = True Then
			' Only Yes continues. No and Cancel both leave the existing file alone.
			If MsgBox("Error! File already exists! Do you wish to replace this file with a new one??", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub
		End If

        'Check what reporting they want: bigram counts, similarity to bigrams, or percent bigram matches
        If chkReportResultsAsARFF.checked = True Then
            ' The ARFF name is built from the chosen results filename. When ARFF is unchecked,
            ' this name stays Nothing and the mode and proportion stay 0 in the call below.
            sClassificationSimilarityArffFilename = s_ChopExtension(sfdSaveFile.FileName) & "arff"
            If optBigramCounts.checked = True Then
                ' Mode 1 reports bigram counts and mode 2 reports similarity to the loaded
                ' languages.
                iReportingMode = 1
            Else
                iReportingMode = 2
            End If
            fMinProportionToReport = Val(txtMinProportionToReport.Text)

        End If
		Text = "Starting classification"
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' This lets the title and wait cursor repaint before the long classification blocks the UI
        ' thread.
        System.Windows.Forms.Application.DoEvents()

		cmdClassifyAllIDsInTheAboveRange.Enabled = False

        'The arrays that hold the classification Bigrams and Lengths have already been loaded into memory.

        dMinVectorLength = Val(txtMinimumBigramSize.Text)
        dMinAgreement = Val(txtMinimumProportionOfAgreement.Text)
        ' Val returns a Double, and it is converted to Integer here because Option Strict is off.
        ' Text that is not numeric gives 0.
        iMaxBigramsToUse = Val(txtMaxWordsToParse.Text)

        iFromID = Val(txtFromID.Text)
        iToID = Val(txtToID.Text)
        'PROBLEM!!!!! NO CHECKS ON FROM AND TO!  !!!!


        ClassifyItemsByLanguage( _
            iFromID, _
            iToID, _
            igLanguageClassBigramArray, _
            fgLanguageClassBigramArrayLength, _
            igLanguageClassLast, _
            sgLanguageClassName, _
            dMinVectorLength, _
            dMinAgreement, _
            iMaxBigramsToUse, _
            sfdSaveFile.FileName, _
            sClassificationSimilarityArffFilename, _
            iReportingMode, _
            fMinProportionToReport)


        Text = "Finished classification"
        ' The button is re-enabled only after ClassifyItemsByLanguage returns.
        cmdClassifyAllIDsInTheAboveRange.Enabled = True
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdClassifyFeeds_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClassifyFeeds.Click
        Dim iFromID As Integer 'First ID to check for classification
        Dim iToID As Integer 'Last ID to check for classification
        Dim dMinVectorLength As Double
        Dim dMinAgreement As Double
        Dim iMaxBigramsToUse As Integer

        sfdSaveFile.Title = "Enter a NEW filename for the classification results."
        sfdSaveFile.InitialDirectory = sgRSSDataFolder & sgActiveProject
        sfdSaveFile.FileName = "FeedClassification.txt"
        If sfdSaveFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        If sfdSaveFile.FileName = "" Then Exit Sub

        If System.IO.File.Exists(sfdSaveFile.FileName) = True Then
            If MsgBox("Error! File already exists! Do you wish to replace this file with a new one??", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub
        End If
        Me.Text = "Starting classification"
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        cmdClassifyFeeds.Enabled = False
        System.Windows.Forms.Application.DoEvents()

        'Make sure IDs indexed by feed are available for feed classification
        LoadAllItemFeedIndexes()
        On Error Resume Next
        Dim i As Integer
        ' UBound raises an error on an array that was never allocated. With Resume Next, i then
        ' stays 0, so the check below treats that case the same as an empty index.
        i = UBound(igFeedIndexItemList)
        On Error GoTo 0
        ' The feed index is built only if the user answers Yes. No and Cancel both restore the
        ' button and cursor before leaving.
        If i < 1 Then
            If MsgBox("Need to index feeds first! Shall I do this now?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                cmdClassifyFeeds.Enabled = True
                Cursor = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
            BuildNewItemFeedIndex()
        End If

        dMinVectorLength = Val(txtMinimumBigramSize.Text)
        dMinAgreement = Val(txtMinimumProportionOfAgreement.Text)
        iMaxBigramsToUse = Val(txtMaxWordsToParse.Text)

        iFromID = Val(txtFromID.Text)
        iToID = Val(txtToID.Text)
        'PROBLEM!!!!! NO CHECKS ON FROM AND TO!  !!!!

        ClassifyFeedsByLanguage( _
            iFromID, _
            iToID, _
            igLanguageClassBigramArray, _
            fgLanguageClassBigramArrayLength, _
            igLanguageClassLast, _
            sgLanguageClassName, _
            dMinVectorLength, _
            dMinAgreement, _
            iMaxBigramsToUse, _
            sfdSaveFile.FileName)

        Me.Text = "Finished classification"
        cmdClassifyFeeds.Enabled = True
        Cursor = System.Windows.Forms.Cursors.Default

    End Sub
	Private Sub cmdClassifyText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClassifyText.Click
		Dim dMinVectorLength As Double
		Dim dMinAgreement As Double
		Dim iClass As Integer
		Dim l As Integer
		Dim iBigramCount As Integer
		
		Dim dTextLanguageRating() As Double
		Dim fTextBigramArrayLength As Double
		Dim iTextBigram(,) As Integer
		
		dMinVectorLength = Val(txtMinimumBigramSize.Text)
		dMinAgreement = Val(txtMinimumProportionOfAgreement.Text)
		
		txtTextRating.Text = ""

		If txtLanguageText.Text <> "" Then
			iClass = i_ClassifyText(txtLanguageText.Text, igLanguageClassBigramArray, fgLanguageClassBigramArrayLength, igLanguageClassLast, dTextLanguageRating, iTextBigram, fTextBigramArrayLength, iBigramCount, dMinVectorLength, dMinAgreement)
			
			' A negative class means the text could not be classified.
			If iClass >= 0 Then
				MsgBox("Your text seems to be in " & sgLanguageClassName(iClass))
				
				' Ratings are listed for classes 1 to igLanguageClassLast, so class 0 is not shown
				' here.
				For l = 1 To igLanguageClassLast
					txtTextRating.Text = txtTextRating.Text & Format(dTextLanguageRating(l), "0.000") & " " & sgLanguageClassName(l) & vbCrLf
				Next l
                txtTextRating.Text = txtTextRating.Text & Format(Len(txtLanguageText.Text), "") & " chars, " & vbCrLf & Format(fTextBigramArrayLength, "0") & " bigram vector length"
            Else
                MsgBox("I'm sorry, your text could not be classified. Perhaps it was too short or not typical for its language.")
            End If
        Else
            MsgBox("Please enter some text in the box above to classify!")
        End If

    End Sub

    Private Sub cmdConvertClassificationFileToFeedLists_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConvertClassificationFileToFeedLists.Click

        Dim iLanguage As Integer 'Loop counter for languages (1+ as file loaded and languages created)
        Dim iFieldLanguageisIn As Integer 'Loop counter for indicating which tab-delimited field in input file holds the current language
        Dim x() As String 'Holds the tab-delimited fields in the input file
        Dim iFirstLanguageIndexField As Integer 'Which tab-delimited field will the first language index be found on?
        Dim iLastLanguageIndexField As Integer 'Which tab-delimited field is the final one in this record that has a language index in?

        Dim i As Integer

        Dim iIDList() As Integer
        Dim iIDLast As Integer

        'send in filename of classified items
        ofdOpenFile.Title = "Select a file of classifications. Must be of the form Feed ID tab classification [then tab anything] and with a header line, exactly as produced by the language classification feature."
        ofdOpenFile.InitialDirectory = sgRSSDataFolder & sgActiveProject

        If ofdOpenFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        If ofdOpenFile.FileName = "" Then Exit Sub
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        cmdConvertClassificationFileToFeedLists.Enabled = False
        'Read the first record to find out how many languages are indicated.
        Dim s As String
        Try
            FileOpen(1, ofdOpenFile.FileName, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            ' Only the header line is read here, and file number 1 is closed straight away. Each
            ' extraction call below reads the file again.
            s = LineInput(1)
        Catch ex As Exception
            cmdConvertClassificationFileToFeedLists.Enabled = True
            Cursor = System.Windows.Forms.Cursors.Default
            MsgBox("The selected file could not be read: " & ex.Message)
            Exit Sub
        Finally
            FileClose(1)
        End Try
        x = Split(s, vbTab)

        i = UBound(x)
        ' The header line decides the language columns. Language names run from field 3 up to the
        ' second-to-last field. For example, a header of 7 tab-separated fields (UBound 6) gives
        ' fields 3 to 5, which are languages 1 to 3.
        iFirstLanguageIndexField = 3
        iLastLanguageIndexField = i - 1

        For iFieldLanguageisIn = iFirstLanguageIndexField To iLastLanguageIndexField
            ' This maps a field index to a language number starting at 1. Field 3 is language 1
            ' and field 5 is language 3.
            iLanguage = iFieldLanguageisIn - iFirstLanguageIndexField + 1

            ExtractIDListFromFirstColumnOfFile(ofdOpenFile.FileName, 2, iLanguage, igFeedCount, iIDList, iIDLast)
            ' Each language's ID list is saved under the name taken from that header field.
            SaveSelectedSubprojectFeedIDsToFile(iIDList, iIDLast, x(iFieldLanguageisIn))

        Next iFieldLanguageisIn
        cmdConvertClassificationFileToFeedLists.Enabled = True
        Cursor = System.Windows.Forms.Cursors.Default
        ' The count equals the number of language fields in the header. It is zero or negative
        ' when the header has fewer than 5 fields, and then the loop never runs.
        MsgBox(Format(iLastLanguageIndexField - iFirstLanguageIndexField + 1) & " classifications saved.")
    End Sub

    Private Sub cmdLoadLanguageClasses_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoadLanguageClasses.Click


        'Note: if no languages have been recognised and the user does not yet have a file to load, tell them how to make one:
        'You must create a file of languages and their classifications, in the form where each record is tab separated and consists of
        'ID # , Language name , Language name 2 ....
        'For the 1st ~20 items use your knowledge of language to categorise them, then select for each feed a set of IDs in Download Twitter, then use Collections/Convert Feed ID lists in files into Language array list.
        'THEN return here

        ofdOpenFile.Title = "Select a file of language classifications. Must be of the form: " & lblClass2.Text
        ofdOpenFile.InitialDirectory = sgRSSDataFolder & sgActiveProject
        'User puts in the language name for each class
        If ofdOpenFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        If ofdOpenFile.FileName = "" Then Exit Sub
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Text = "Working...."
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
        cmdLoadLanguageClasses.Enabled = False

        'Read file and save array of classifications for each item ID
        LoadLanguageClassificationArraysForItems( _
                ofdOpenFile.FileName, _
                igLanguageClassBigramArray, _
                fgLanguageClassBigramArrayLength, _
                igClassifiedItemID, _
                igItemClassification, _
                igTotalClassifiedItems, _
                sgLanguageClassName, _
                igLanguageClassLast)

        ' All three classify buttons are enabled as soon as the load call returns.
        cmdClassifyText.Enabled = True
        cmdClassifyAllIDsInTheAboveRange.Enabled = True
        cmdClassifyFeeds.Enabled = True
        PopulateLanguageClassArray()

        cmdLoadLanguageClasses.Text = "Change List of Item IDs Classified by Language"

        cmdLoadLanguageClasses.Enabled = True
        Cursor = System.Windows.Forms.Cursors.Default
        ' The title is reset to the assembly name, not back to "Language Classification".
        Me.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName.Name

    End Sub

    Private Sub PopulateLanguageClassArray()

        Dim iClass As Integer
        '----------------------------------------------------------------
        'Fill the dropdown with the list of classes currently recognised
        cboLanguageClasses.Visible = True
        cboLanguageClasses.Items.Clear()
        ' This starts at class 0, so the dropdown has one more entry than the rating list shown by
        ' cmdClassifyText.
        For iClass = 0 To igLanguageClassLast
            cboLanguageClasses.Items.Add(Format(iClass, "") & ":" & sgLanguageClassName(iClass))
        Next iClass
        '----------------------------------------------------------------
    End Sub

End Class
