' Menu handlers and helpers that build user-to-user mention networks from a tab-separated file of
' posts, and that strip short URLs, #hashtags or @users from one column of such a file. The
' network path starts at the menu handler, which asks for the ranking type and node limit.
' CreateNetworkFromAtUserTweets then locates the raw data file and its text and user columns,
' names the outputs with s_NameNetwork, hands the work to the twitter module and opens the results
' in Network windows. Each filtering path has the same shape: a handler picks the input file, a
' 1-based column and two output files, a column routine copies the file line by line, and a text
' routine cuts matches out of the chosen field and logs each one. The handlers share the form's
' ofdOpenFile and sfdSaveFile dialogs and the global data and reports folders, so each sets a
' dialog's title, folder and name before showing it.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting

Partial Friend Class mdiMain
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region
	
	''' <summary>
	''' Builds a trie of the feed URLs in sgFeedURL(1..igFeedCount) in four parallel arrays: the key
	''' string, the less and more pointers, and the feed number held at each slot. All four start
	''' with an upper bound of igFeedCount + 1 and are always resized together, so they keep the
	''' same bound. If the trie gives back an existing slot for a repeated URL, the later feed
	''' number overwrites the earlier one in iUsersId.
	''' </summary>
	Public Sub GetTrieOfUsersInProject(ByRef sUsers() As String, ByRef iUsersLessPtr() As Integer, ByRef iUsersMorePtr() As Integer, ByRef iUsersId() As Integer, ByRef iUsersCount As Integer)

		Dim iStartNumUsers As Integer
		Dim iFileNum As Integer
		
		iStartNumUsers = igFeedCount + 1
		ReDim sUsers(iStartNumUsers)
		ReDim iUsersLessPtr(iStartNumUsers)
		ReDim iUsersMorePtr(iStartNumUsers)
		ReDim iUsersId(iStartNumUsers)
		
		' The count restarts at zero, and the ReDims above have already cleared whatever the
		' passed arrays held.
		iUsersCount = 0
		
		Call frmSearch.DefInstance.ProgressBarStart(igFeedCount)
		
		For iFileNum = 1 To igFeedCount
			
			' Capacity doubles once the count reaches the current upper bound, before the next
			' insertion, e.g. 11 to 22 to 44. ReDim Preserve keeps the existing nodes, and
			' resizing all four arrays together keeps pointers and ids aligned.
			If iUsersCount = iStartNumUsers Then
				iStartNumUsers = iStartNumUsers * 2
				ReDim Preserve sUsers(iStartNumUsers)
				ReDim Preserve iUsersLessPtr(iStartNumUsers)
				ReDim Preserve iUsersMorePtr(iStartNumUsers)
				ReDim Preserve iUsersId(iStartNumUsers)
			End If
			
			' The progress bar moves only on every 1000th feed, so a project of 2500 feeds updates
			' it at 1000 and 2000 before ProgressBarStop.
			If iFileNum Mod 1000 = 0 Then
				Call frmSearch.DefInstance.ProgressBarContinue(iFileNum)
			End If
			
			' Feeds whose URL is Nothing or empty are skipped and get no trie entry.
			If Not sgFeedURL(iFileNum) Is Nothing Then
				If sgFeedURL(iFileNum) <> "" Then
					' The slot index returned by the trie routine is used directly as the place to
					' record which feed number owns that URL.
					iUsersId(Trie.i_GetTriePositionForString(sgFeedURL(iFileNum), sUsers, iUsersLessPtr, iUsersMorePtr, iUsersCount, False)) = iFileNum
				End If
			End If
		Next iFileNum
		
		Call frmSearch.DefInstance.ProgressBarStop()
		
	End Sub
	
	Private Sub mnuCountFrequencyOfIdenticalTexts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCountFrequencyOfIdenticalTexts.Click
		
		' Only points the user to the search window's save option; no counting happens here.
		MsgBox("In the search window, select the Save tab and check the 'Save frequency list of matches (v. slow)' option. Then run your search. Leave search box blank for the entire project.")
		
	End Sub
	
	Private Sub mnuTwitterCreateNetworkFromAtUserTweets_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTwitterCreateNetworkFromAtUserTweets.Click
		
		Dim iSelection As Integer
		Dim iMaxNodes As Integer
		
		' Val turns a cancelled or non-numeric answer into 0, for which s_NameNetwork returns an
		' empty label. Codes 5 and 6, which s_NameNetwork also names, are not offered in this
		' prompt.
		iSelection = Val(InputBox("For post from->to network, select the top users with:" & vbNewLine & _
			" 1: Largest Minimum of {posts FROM user to someone, posts TO user from someone - @user}" & vbNewLine & _
			" 2: Most posts sent + received" & vbNewLine & _
			" 3: Most posts TO user (always used for co-networks)" & vbNewLine & _
			" 4: Most posts FROM user", DefaultResponse:="1"))
		
		' The loop repeats only while iMaxNodes is still 0, which happens only when converting the
		' answer throws, because any answer below 2 (cancel or text included) becomes 50. An entry
		' such as 3000000000 overflows Int32, so the assignment fails, iMaxNodes stays 0 and the
		' prompt appears again.
		Do While iMaxNodes = 0
			Try 
				iMaxNodes = Val(InputBox("Enter the maximum number of nodes for the networks. More than 50 makes the networks too cluttered, and large numbers (e.g., Over 20,000) may result in an out of memory error when creating the networks.", DefaultResponse:="50"))
				If iMaxNodes < 2 Then
					iMaxNodes = 50
				End If
			Catch ex As Exception
				MsgBox("Sorry, the biggest number allowed is: " & CStr(Int32.MaxValue) & vbNewLine & vbNewLine & ex.Message)
			End Try
		Loop 
		
		Call CreateNetworkFromAtUserTweets(iSelection, iMaxNodes)
	End Sub
	
	''' <summary>
	''' Gathers the input file, its text and user columns, the output names and two yes/no choices.
	''' It then has the twitter module write the mention network, the co-network and their
	''' information files. sOptionalTweetersFile is passed straight through, and the handler above
	''' leaves it empty. Every early Exit Sub happens before anything is written.
	''' </summary>
	Private Sub CreateNetworkFromAtUserTweets(ByVal iSelectionType As Integer, ByVal iMaxNodes As Integer, Optional ByRef sOptionalTweetersFile As String = "")
		
		Dim pTwitterUserCol As Integer
		Dim pTwitterTextCol As Integer
		Dim sRawTweetsFile As String
		
		Dim sResFile As String
		Dim sNetFile As String
		Dim sCoNetFile As String
		Dim bWantScaledNumbers As Boolean
		Dim bWantCoNetwork As Boolean

		' Stops here when no file was chosen or a column answer was below 1.
		If Not b_GetTwitterRawDataFileAndColumnNumbers(sRawTweetsFile, pTwitterTextCol, pTwitterUserCol) Then
			Exit Sub
		End If
		
		'Get the results files base name
		sfdSaveFile.Title = "Base filename for main results"
		' Suggests a results name in the reports folder made from the raw file name plus _res.txt.
		' The network names below come from whatever name the user finally accepts.
		sfdSaveFile.FileName = sgReportsFolder & "\" & s_GetFileNameOfFile(s_ChopFileNameExtension(sRawTweetsFile) & "_res.txt")
		sfdSaveFile.InitialDirectory = sgReportsFolder
		If sfdSaveFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
			Exit Sub
		End If
		sResFile = sfdSaveFile.FileName
		
		' Both network paths are the results name with its extension removed, plus the label from
		' s_NameNetwork, plus a suffix. For type 1 with 50 nodes, the directed file ends in '
		' Top50MaxMinFromTo tweets.net' and the co-network ends in ' Top50TweetedUsers
		' co-tweeted.net'.
		sNetFile = s_ChopFileNameExtension(sResFile) & s_NameNetwork(iSelectionType, iMaxNodes, False) & "tweets.net"
		sCoNetFile = s_ChopFileNameExtension(sResFile) & s_NameNetwork(iSelectionType, iMaxNodes, True) & "co-tweeted.net"

		bWantScaledNumbers = False
		If MsgBox("Use scaled numbers rather than original numbers in the networks?" & vbNewLine & vbNewLine & "Click YES unless exporting the network to a spreadsheet or another graphics package (the scaled network looks better in Mozdeh).", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			bWantScaledNumbers = True
		End If
		
		bWantCoNetwork = False
		' This answer only decides whether the co-network window opens later; the co-network file
		' is still passed to the twitter module and gets its information file either way.
		If MsgBox("Only show the User1->User2 network?" & vbNewLine & vbNewLine & "Click NO to see the co-network too.", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
			bWantCoNetwork = True
		End If
		
		Me.Text = "Working..."
		Me.Cursor = Cursors.WaitCursor
		' DoEvents lets the new caption and wait cursor paint before the long, blocking network
		' build.
		System.Windows.Forms.Application.DoEvents()
		
		twitter.TwitterCreateNetworkFromAtUserTweets(sRawTweetsFile, sOptionalTweetersFile, pTwitterTextCol, pTwitterUserCol, iMaxNodes, iSelectionType, bWantScaledNumbers, sResFile, sNetFile, sCoNetFile, Me)
		
		' Failures while making the information files are caught, so the networks already written
		' are kept and still offered for viewing. Failures in the network build above are not
		' caught here.
		Try
			Call twitter.MakeNetworkInfoFilesForTwitter(sNetFile, sRawTweetsFile, pTwitterUserCol, pTwitterTextCol, True)
			Call twitter.MakeNetworkInfoFilesForTwitter(sCoNetFile, sRawTweetsFile, pTwitterUserCol, pTwitterTextCol, False)
		Catch ex As Exception
			MsgBox("System error creating information files for the networks. The networks are OK but the tweet information for them could not be created because there was too much. Please try again with fewer nodes." & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "cmdTwitterCreateNetworkFromAtUserTweets")
		End Try

		Me.Text = System.Windows.Forms.Application.ProductName & " Networks saved to " & sNetFile & " and " & sCoNetFile
		Me.Cursor = Cursors.Default
		
		'Now load the network/s
		If iMaxNodes < 100 OrElse MsgBox("View the new Usser1->User2 network now? It has " & iMaxNodes & " nodes." & vbNewLine & vbNewLine & sNetFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
			Dim frmNet As New Network
			frmNet.sgPajekFileToLoad = sNetFile
			frmNet.WindowState = System.Windows.Forms.FormWindowState.Normal
			frmNet.Show()
			' Lets the newly shown window process pending messages before the layout and stretch
			' calls run on it.
			System.Windows.Forms.Application.DoEvents()
			frmNet.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
			frmNet.StretchNetworkToFillScreen(0, 0)
			frmNet.BringToFront()
			
			If bWantCoNetwork Then
				Dim frmCoNet As New Network
				frmCoNet.sgPajekFileToLoad = sCoNetFile
				frmCoNet.WindowState = System.Windows.Forms.FormWindowState.Normal
				frmCoNet.Show()
				System.Windows.Forms.Application.DoEvents()
				frmCoNet.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
				frmCoNet.StretchNetworkToFillScreen(0, 0)
				frmCoNet.BringToFront()
			End If
		End If
		' The summary appears only for networks under 100 nodes, the same case in which they were
		' opened without a prompt.
		If iMaxNodes < 100 Then MsgBox("User1->User2 network saved to:" & vbNewLine & sNetFile & vbNewLine & "User1-User2 co-network saved to:" & vbNewLine & sCoNetFile & vbNewLine & vbNewLine & "The networks can be viewed in Mozdeh, Gephi, Pajek, UCINET or any program importing Pajek files." & vbNewLine & vbNewLine & "The first network loaded has an arrow from @user1 to @user2 when @user1 posts mentioning @user2." & vbNewLine & "The second network loaded has a line between @user1 and @user2 when posts mention both @user1 and @user2.")
		
	End Sub
	
	''' <summary>
	''' Returns the label placed between the results base name and the network suffix, padded with
	''' spaces so the parts stay separated. For co-networks, types 1, 2 and 4 give the same
	''' TweetedUsers label as type 3. Types 5 and 6 ignore iMaxNodes, and any other type, such as 0
	''' from a blank answer, gives an empty string. For example, type 4 with 200 nodes gives '
	''' Top200Tweeters ' for the directed network.
	''' </summary>
	Public Function s_NameNetwork(ByVal iSelectionType As Integer, ByVal iMaxNodes As Integer, ByVal bIsCoNetwork As Boolean) As String
		'Create names
		Select Case iSelectionType
			Case 5 'select
				Return " SelectedUsers "
			Case 6 'all
				Return " AllUsers "
			Case 3
				Return " Top" & iMaxNodes.ToString.Trim & "TweetedUsers " 'Most tweeted
			Case 1
				If bIsCoNetwork Then
					Return " Top" & iMaxNodes.ToString.Trim & "TweetedUsers "
				Else
					Return " Top" & iMaxNodes.ToString.Trim & "MaxMinFromTo " 'Largest minimum
				End If
			Case 2
				If bIsCoNetwork Then
					Return " Top" & iMaxNodes.ToString.Trim & "TweetedUsers "
				Else
					Return " Top" & iMaxNodes.ToString.Trim & "TotalFromTo " 'Most posts sent and recieved
				End If
			Case 4
				If bIsCoNetwork Then
					Return " Top" & iMaxNodes.ToString.Trim & "TweetedUsers "
				Else
					Return " Top" & iMaxNodes.ToString.Trim & "Tweeters " 'Most tweets to users posted by (low FANS/SENTS)
				End If
			Case Else
				Return ""
		End Select
		
	End Function

	''' <summary>
	''' Finds the raw data file and infers or asks for the 1-based text and user column numbers. It
	''' returns True only when a file is set and both columns are at least 1. A gender chosen in the
	''' search window narrows the search to files ending in _Male.txt or _Female.txt. Every Exit
	''' Function returns the default False and leaves the ByRef values as they were set up to that
	''' point.
	''' </summary>
	Private Function b_GetTwitterRawDataFileAndColumnNumbers(ByRef sRawTweetsFile As String, ByRef iTweetsCol As Integer, ByRef iTweetersCol As Integer) As Boolean
		Dim sColHeaderList As String
		Dim sColHeaders() As String
		Dim sFileSpec As String
		Dim sRawTweetsFiles() As String
		
		'Open data source file if one is needed
		If sgDataFolder Is Nothing OrElse sgDataFolder = "" Then
			' The global keeps this default, the active project's raw data folder, for later
			' calls.
			sgDataFolder = sgRSSDataFolder & sgActiveProject & "raw data"
		End If
		sFileSpec = "*.txt"
		If frmSearch.DefInstance.cboGender.Text = "Male" Then
			sFileSpec = "*_Male.txt"
		ElseIf frmSearch.DefInstance.cboGender.Text = "Female" Then 
			sFileSpec = "*_Female.txt"
		End If
		
		If Not Directory.Exists(sgDataFolder) Then
			Directory.CreateDirectory(sgDataFolder)
		End If
		' Only the gender masks are longer than the five-character '*.txt', so this branch runs
		' only when Male or Female is selected.
		If sFileSpec.Length > 6 Then 'have selected a gender which requires a filespec
			sRawTweetsFiles = Directory.GetFiles(sgDataFolder, sFileSpec)
			' With no gendered file present, the first .txt file found is given to
			' SplitRawDataFolderByGender, and the listing below is repeated so any files it
			' produced are picked up.
			If UBound(sRawTweetsFiles) < 0 Then 'no gender files so see if theres an unsplit raw data file
				sRawTweetsFiles = Directory.GetFiles(sgDataFolder, "*.txt")
				If UBound(sRawTweetsFiles) >= 0 Then 'assume the raw data file is here, so rebuild it
					Call twitter.SplitRawDataFolderByGender(sRawTweetsFiles(0))
				End If
			End If
		End If
		sRawTweetsFiles = Directory.GetFiles(sgDataFolder, sFileSpec)
		
		' Exactly one match is taken automatically. Two or more set an empty name so the user must
		' pick one, and with no match the name passed in is kept.
		If UBound(sRawTweetsFiles) >= 0 Then
			Select Case UBound(sRawTweetsFiles)
				Case 0
					sRawTweetsFile = sRawTweetsFiles(0)
				Case Else
					sRawTweetsFile = ""
			End Select
		End If
		
		If sRawTweetsFile = "" Then
			' The question is asked only when no candidate file exists; with several candidates
			' the picker opens directly.
			If UBound(sRawTweetsFiles) < 0 Then
				If MsgBox("A file of texts is needed for this but there are none associated with this project. This file is not available in subprojects. Do you have a file to use saved elsewhere?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
					Exit Function
				End If
			End If
			ofdOpenFile.Title = "Select raw data file of tweets to use (if a filename contains 'Filtered' then select this one)"
			ofdOpenFile.InitialDirectory = sgDataFolder
			If ofdOpenFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
				MsgBox("A file is needed. Please try again.", MsgBoxStyle.OkOnly)
				Exit Function
			Else
				sRawTweetsFile = ofdOpenFile.FileName
			End If
		End If
		
		'Get the user and text columns
		sColHeaderList = s_ListColumnHeaders(sRawTweetsFile, sColHeaders)
		' Headers are 0-based and columns 1-based. A "Title" header at index 3 means column 4, and
		' "AuthorURL" at index 8 means column 9. IndexOf is case-sensitive. A cancelled or
		' non-numeric answer gives column 0, which makes the caller stop.
		If Not sColHeaders Is Nothing AndAlso UBound(sColHeaders) >= 3 AndAlso sColHeaders(3).IndexOf("Title") >= 0 Then
			iTweetsCol = 4
		Else
			iTweetsCol = Val(InputBox("Which column contains the TWEETS, comments or posts (select Title column)" & vbNewLine & sColHeaderList, DefaultResponse:="4"))
		End If
		If Not sColHeaders Is Nothing AndAlso UBound(sColHeaders) >= 8 AndAlso sColHeaders(8).IndexOf("AuthorURL") >= 0 Then
			iTweetersCol = 9
		Else
			iTweetersCol = Val(InputBox("Which column contains the tweetERs or users (select AuthorURL col.)" & vbNewLine & sColHeaderList, "NOT AuthorName col", "9"))
		End If
		' A column below 1, for example from a cancelled prompt, returns False even though the
		' file name has already been set.
		If iTweetsCol < 1 OrElse iTweetersCol < 1 Then Exit Function
		Return True
	End Function
	
	''' <summary>
	''' Uses the same file search as above, except that it prefers a single *_AllFiltered.txt file,
	''' falls back to a single .txt file, and ignores the gender setting. It then gets the 1-based
	''' date column. On any cancel, iDateCol keeps its incoming value, because as a Sub it reports
	''' no success flag.
	''' </summary>
	Private Sub GetTwitterRawDataFileAndDateColumnNumbers(ByRef sRawTextsFile As String, ByRef iDateCol As Integer)
		Dim sColHeaderList As String
		Dim sRawTextsFiles() As String
		Dim sColHeaders() As String

		If sgDataFolder Is Nothing OrElse sgDataFolder = "" Then
			sgDataFolder = sgRSSDataFolder & sgActiveProject & "raw data"
		End If
		If Not Directory.Exists(sgDataFolder) Then
			Directory.CreateDirectory(sgDataFolder)
		End If
		
		' All *_AllFiltered.txt names are tried first; every .txt file is considered only when
		' none of those exists.
		sRawTextsFiles = Directory.GetFiles(sgDataFolder, "*_AllFiltered.txt")
		
		If Not sRawTextsFiles Is Nothing AndAlso UBound(sRawTextsFiles) >= 0 Then
			Select Case UBound(sRawTextsFiles)
				Case 0
					sRawTextsFile = sRawTextsFiles(0)
				Case Else
					sRawTextsFile = ""
			End Select
		Else
			sRawTextsFiles = Directory.GetFiles(sgDataFolder, "*.txt")
			Select Case UBound(sRawTextsFiles)
				Case 0
					sRawTextsFile = sRawTextsFiles(0)
				Case Else
					sRawTextsFile = ""
			End Select
		End If
		
		If sRawTextsFile = "" Then
			' When several files matched, this question is skipped and the picker opens straight
			' away.
			If UBound(sRawTextsFiles) < 0 Then
				If MsgBox("A file of texts is needed for this but there are none associated with this project. This file is not available in subprojects. Do you have a file to use saved elsewhere?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
					Exit Sub
				End If
			End If
			ofdOpenFile.Title = "Select raw data file of tweets to use (if a filename contains 'Filtered' then select this one)"
			ofdOpenFile.InitialDirectory = sgDataFolder
			If ofdOpenFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
				MsgBox("A file is needed. Please try again.", MsgBoxStyle.OkOnly)
				Exit Sub
			Else
				sRawTextsFile = ofdOpenFile.FileName
			End If
		End If

		sColHeaderList = s_ListColumnHeaders(sRawTextsFile, sColHeaders)
		' When header index 3 contains 'Published', column 3 is returned without asking; otherwise
		' the user chooses, with 3 as the default.
		If Not sColHeaders Is Nothing AndAlso UBound(sColHeaders) >= 3 AndAlso sColHeaders(3).IndexOf("Published") >= 0 Then
			iDateCol = 3
		Else
			iDateCol = Val(InputBox("Which column contains the dates (select Published column)" & vbNewLine & sColHeaderList, DefaultResponse:="3"))
		End If
		
	End Sub
	
	''' <summary>
	''' Opens a chosen Pajek .net file in a new Network window, lays it out and stretches it, using
	''' the same display steps as after a network is created.
	''' </summary>
	Private Sub mnuLoadNetwork_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLoadNetwork.Click
		Dim frmNet As Form
			
		Dim sOriginalFilter As String
		' The shared dialog's filter is saved, then restored on both the cancel and OK paths, so
		' other users of ofdOpenFile keep their own filter.
		sOriginalFilter = ofdOpenFile.Filter
		ofdOpenFile.Filter = "Pajek network (*.net)|*.net"
		ofdOpenFile.Title = "Select network to load"
		ofdOpenFile.InitialDirectory = sgReportsFolder
		If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then
			ofdOpenFile.Filter = sOriginalFilter
			Exit Sub
		Else
			ofdOpenFile.Filter = sOriginalFilter
		End If

		frmNet = New Network
		' Network members are reached through CType because frmNet is declared as a plain Form.
		CType(frmNet, Network).sgPajekFileToLoad = ofdOpenFile.FileName

		frmNet.WindowState = FormWindowState.Normal
		frmNet.Show()
		System.Windows.Forms.Application.DoEvents()
		CType(frmNet, Network).RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
		CType(frmNet, Network).StretchNetworkToFillScreen(0, 0)
		frmNet.BringToFront()

	End Sub
	
	''' <summary>
	''' Any cancelled dialog, or a column below 1, exits before anything is written.
	''' </summary>
	Private Sub mnuRemoveShortURLs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRemoveShortURLs.Click
		Dim iSourceCol As Integer
		Dim sMainResultsFile As String
		
		ofdOpenFile.Title = "Select file of tweets"
		ofdOpenFile.InitialDirectory = sgDataFolder
		If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

		iSourceCol = Val(InputBox("Which column contains the texts to be filtered for short URLs?" & vbNewLine & s_ListColumnHeaders(ofdOpenFile.FileName, Nothing), DefaultResponse:="4"))
		If iSourceCol < 1 Then Exit Sub

		sfdSaveFile.FileName = s_ChopFileNameExtension(ofdOpenFile.FileName) & " noShortURLs.txt"
		sfdSaveFile.InitialDirectory = sgDataFolder
		sfdSaveFile.Title = "Enter a name for the results file."
		If sfdSaveFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
		sMainResultsFile = sfdSaveFile.FileName

		' sfdSaveFile is reused for the URL list, so the main results name was copied out first;
		' the list path is read back from the dialog in the call below.
		sfdSaveFile.FileName = s_ChopFileNameExtension(sMainResultsFile) & " URLs extracted [not data file].txt"
		sfdSaveFile.Title = "Enter a name for the file of extracted URLs ."
		If sfdSaveFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

		Me.Text = "Working..."
		Me.Cursor = Cursors.WaitCursor
		Call RemoveShortURLsFromCol(ofdOpenFile.FileName, iSourceCol, sMainResultsFile, sfdSaveFile.FileName)
		Me.Text = System.Windows.Forms.Application.ProductName
		Me.Cursor = Cursors.Default
		Beep()

	End Sub

	''' <summary>
	''' Copies the tab-separated source file to the results file, passing the chosen field of each
	''' line through RemoveShortURLsFromText, which logs every removed URL. Empty lines are dropped.
	''' Lines too short to have the column, or without '://', are copied unchanged. The streams are
	''' closed in Finally, and any I/O exception then passes on to the caller.
	''' </summary>
	Public Sub RemoveShortURLsFromCol(ByRef sSourceFile As String, ByVal iSourceCol As Integer, ByVal sMainResultsFile As String, ByVal sURLListFile As String)

		Dim iParts As Integer

		Dim srSourceFile As StreamReader
		Dim swMainResultsFile As StreamWriter
		Dim swURLListFile As StreamWriter

		Dim sTextLine As String
		Dim sSeparator() As String

		' Converts the 1-based column to a 0-based index, so column 4 reads sSeparator(3).
		iSourceCol = iSourceCol - 1

		Try
			srSourceFile = New StreamReader(sSourceFile)
			swMainResultsFile = New StreamWriter(sMainResultsFile)
			swURLListFile = New StreamWriter(sURLListFile)

			Do 
				sTextLine = srSourceFile.ReadLine
				If Not sTextLine Is Nothing Then
					If sTextLine <> "" Then
						sSeparator = sTextLine.Split(vbTab)
						If UBound(sSeparator) >= iSourceCol Then
							If sSeparator(iSourceCol).IndexOf("://") >= 0 Then
								Call RemoveShortURLsFromText(sSeparator(iSourceCol), swURLListFile)

								' Rejoins the fields with tabs and writes the last one with
								' WriteLine, so no trailing tab is added; a line of 5 fields gets
								' 4 tabs, as in the source.
								For iParts = 0 To UBound(sSeparator) - 1
									swMainResultsFile.Write(sSeparator(iParts) & vbTab)
								Next iParts
								swMainResultsFile.WriteLine(sSeparator(UBound(sSeparator)))
							Else
								swMainResultsFile.WriteLine(sTextLine)
							End If
						Else
							swMainResultsFile.WriteLine(sTextLine)
						End If
					End If
				End If
			Loop Until sTextLine Is Nothing

		Finally
			If Not srSourceFile Is Nothing Then srSourceFile.Close()

			If Not swMainResultsFile Is Nothing Then swMainResultsFile.Close()
			If Not swURLListFile Is Nothing Then swURLListFile.Close()
		End Try

	End Sub
	
	Public Sub RemoveShortURLsFromText(ByRef sText As String, ByRef swURLList As StreamWriter)

		Dim iPtr As Integer
		Dim iScanPtr As Integer
		Dim sChar As String

		iPtr = sText.IndexOf("http://")
		If iPtr < 0 Then iPtr = sText.IndexOf("https://")
		Do Until iPtr < 0
			iScanPtr = iPtr + 6 'start AT the http: chars
			Do While iScanPtr > 0
				sChar = sText.Substring(iScanPtr, 1)
				'are we in a short URL
				If (sChar >= "a" AndAlso sChar <= "z") OrElse (sChar >= "A" AndAlso sChar <= "Z") OrElse (sChar = "/") OrElse (sChar >= "0" AndAlso sChar <= "9") OrElse (sChar = ".") Then
					' A link that reaches the last character is removed together with everything
					' from its start, and the sub returns at once.
					If iScanPtr >= sText.Length - 1 Then 'happens if the url ends at the end of the text
						If Not swURLList Is Nothing Then swURLList.WriteLine(sText.Substring(iPtr))
						sText = sText.Substring(0, iPtr)
						Exit Sub
					End If
				Else
					' The link is logged before sText changes, because the cut removes exactly
					' those characters.
					If Not swURLList Is Nothing Then swURLList.WriteLine(sText.Substring(iPtr, iScanPtr - iPtr))

					sText = sText.Substring(0, iPtr) & sText.Substring(iScanPtr)
					Exit Do
				End If
				iScanPtr = iScanPtr + 1
			Loop 
			iPtr = sText.IndexOf("http://")
			If iPtr < 0 Then iPtr = sText.IndexOf("https://")
		Loop 
	End Sub

	Private Sub mnuRemoveHashtags_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRemoveHashtags.Click
		Dim iSourceCol As Integer
		Dim sMainResultsFile As String

		ofdOpenFile.Title = "Select file of tweets"
		ofdOpenFile.InitialDirectory = sgDataFolder
		If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

		iSourceCol = Val(InputBox("Which column contains the texts to be filtered to remove #hashtags?" & vbNewLine & s_ListColumnHeaders(ofdOpenFile.FileName, Nothing), DefaultResponse:="4"))
		If iSourceCol < 1 Then Exit Sub

		sfdSaveFile.FileName = s_ChopFileNameExtension(ofdOpenFile.FileName) & " noHashtags.txt"
		sfdSaveFile.InitialDirectory = sgDataFolder
		sfdSaveFile.Title = "Enter a name for the results file."
		If sfdSaveFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
		sMainResultsFile = sfdSaveFile.FileName

		sfdSaveFile.FileName = s_ChopFileNameExtension(sMainResultsFile) & " Hashtags found list [not data file].txt"
		sfdSaveFile.Title = "Enter a name for the file of extracted hashtags."
		If sfdSaveFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

		Me.Text = "Working..."
		Me.Cursor = Cursors.WaitCursor
		Call RemoveHashtagsFromCol(ofdOpenFile.FileName, iSourceCol, sMainResultsFile, sfdSaveFile.FileName)
		Me.Text = System.Windows.Forms.Application.ProductName
		Me.Cursor = Cursors.Default
		Beep()

	End Sub

	''' <summary>
	''' Does the same line-by-line copy as RemoveShortURLsFromCol, but a field is edited only when
	''' it contains '#', and the removed tags go to the list file. The column is made 0-based on
	''' entry, empty lines are dropped, and all three streams are closed in Finally before any
	''' exception reaches the caller.
	''' </summary>
	Public Sub RemoveHashtagsFromCol(ByRef sSourceFile As String, ByVal iSourceCol As Integer, ByVal sTargetFile As String, ByVal sHashtagListFile As String)

		Dim iParts As Integer

		Dim srSourceFile As StreamReader
		Dim swTargetFile As StreamWriter
		Dim swHashtagListFile As StreamWriter

		Dim sTextLine As String
		Dim sSeparator() As String

		iSourceCol = iSourceCol - 1

		Try
			srSourceFile = New StreamReader(sSourceFile)
			swTargetFile = New StreamWriter(sTargetFile)
			swHashtagListFile = New StreamWriter(sHashtagListFile)

			Do 
				sTextLine = srSourceFile.ReadLine
				If Not sTextLine Is Nothing Then
					If sTextLine <> "" Then
						sSeparator = sTextLine.Split(vbTab)
						If UBound(sSeparator) >= iSourceCol Then
							If sSeparator(iSourceCol).IndexOf("#") >= 0 Then
								Call RemoveHashtagsFromText(sSeparator(iSourceCol), swHashtagListFile)

								For iParts = 0 To UBound(sSeparator) - 1
									swTargetFile.Write(sSeparator(iParts) & vbTab)
								Next iParts
								swTargetFile.WriteLine(sSeparator(UBound(sSeparator)))
							Else
								swTargetFile.WriteLine(sTextLine)
							End If
						Else
							swTargetFile.WriteLine(sTextLine)
						End If
					End If
				End If
			Loop Until sTextLine Is Nothing

		Finally
			If Not srSourceFile Is Nothing Then srSourceFile.Close()

			If Not swTargetFile Is Nothing Then swTargetFile.Close()
			If Not swHashtagListFile Is Nothing Then swHashtagListFile.Close()
		End Try

	End Sub

	''' <summary>
	''' Removes every '#' tag from sText in place, writing each one, '#' included, to swHashtagList
	''' when one is given. A tag continues through characters that Char.IsLetterOrDigit accepts,
	''' accented letters included, plus '_'. For 'I #love_it!', the '!' at index 10 stops the scan,
	''' '#love_it' is logged and sText becomes 'I !'. A lone '#' before a space is logged as '#' and
	''' removed.
	''' </summary>
	Public Sub RemoveHashtagsFromText(ByRef sText As String, ByRef swHashtagList As StreamWriter)

		Dim iPtr As Integer
		Dim iScanPtr As Integer
		Dim [cChar] As Char

		iPtr = sText.IndexOf("#")
		Do Until iPtr < 0
			iScanPtr = iPtr + 1 'start AFTER the # char
			Do While iScanPtr > 0
				' A '#' that is the final character is dropped without being logged, and the sub
				' returns.
				If iScanPtr = sText.Length Then 'happens sometimes when searching for an # char at end of text
					sText = sText.Substring(0, iScanPtr - 1)
					Exit Sub
				End If
				[cChar] = CChar(sText.Substring(iScanPtr, 1))
				'are we in a hashtag
				If Char.IsLetterOrDigit([cChar]) OrElse ([cChar] = "_") Then
					' A tag that reaches the end of the text is logged and truncated from its '#',
					' and the sub returns.
					If iScanPtr >= sText.Length - 1 Then 'happens if the hashtag ends at the end of the text
						If Not swHashtagList Is Nothing Then swHashtagList.WriteLine(sText.Substring(iPtr))
						sText = sText.Substring(0, iPtr)
						Exit Sub
					End If
				Else
					If Not swHashtagList Is Nothing Then swHashtagList.WriteLine(sText.Substring(iPtr, iScanPtr - iPtr))

					sText = sText.Substring(0, iPtr) & sText.Substring(iScanPtr)
					Exit Do
				End If
				iScanPtr = iScanPtr + 1
			Loop 
			' Searching from the start again is enough, because each pass removes the '#' it
			' found, so the loop ends once no '#' is left.
			iPtr = sText.IndexOf("#")
		Loop 
	End Sub
	
	''' <summary>
	''' A third handler of the same shape, passing the chosen column and both output names to
	''' RemoveAtsFromCol. A cancelled dialog or a column below 1 writes nothing.
	''' </summary>
	Private Sub mnuRemoveUsernames_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRemoveUsernames.Click
		Dim iSourceCol As Integer
		Dim sMainResultsFile As String
		
		ofdOpenFile.Title = "Select file of tweets"
		ofdOpenFile.InitialDirectory = sgDataFolder
		If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
		
		iSourceCol = Val(InputBox("Which column contains the texts to be filtered to remove @users?" & vbNewLine & s_ListColumnHeaders(ofdOpenFile.FileName, Nothing), DefaultResponse:="4"))
		If iSourceCol < 1 Then Exit Sub

		sfdSaveFile.FileName = s_ChopFileNameExtension(ofdOpenFile.FileName) & " noAtUsers.txt"
		sfdSaveFile.InitialDirectory = sgDataFolder
		sfdSaveFile.Title = "Enter a name for the results file"
		If sfdSaveFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
		sMainResultsFile = sfdSaveFile.FileName

		sfdSaveFile.FileName = s_ChopFileNameExtension(sMainResultsFile) & " At User list [not data file].txt"
		sfdSaveFile.Title = "Enter a name for the file of extracted users."
		If sfdSaveFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

		Me.Text = "Working..."
		Me.Cursor = Cursors.WaitCursor
		Call RemoveAtsFromCol(ofdOpenFile.FileName, iSourceCol, sMainResultsFile, sfdSaveFile.FileName)
		Me.Text = System.Windows.Forms.Application.ProductName
		Me.Cursor = Cursors.Default
		Beep()

	End Sub
	
End Class
