' Holds the active project's feed list as parallel 1-based arrays indexed by feed ID, loads and
' saves it through rssindex.txt, and assigns each feed owner a gender code.
' LoadFeedDataFromRssindex has to run first, because it sizes the per-feed arrays and sets
' igFeedCount, and every gender routine loops from 1 to igFeedCount. Genders go into igFeedGender
' in one of three ways: by looking up first names in sorted male and female name lists, by
' matching name endings, or by reading a marker in each feed's first item. The result is cached as
' one number per line in genderinfo.txt, and bgFeedGenderLoaded tells later calls that the array
' is already filled. Helpers also turn dot-separated date file names into display text or Date
' values, coarsened according to igDateType.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.IO

Module modRSSData

    Public Const BASIC_VERSION As Boolean = False 'needs changing in modShared also
    Public Const RESTRICTED_VERSION As Boolean = True

    ''' <summary>
    ''' Folder paths are joined to file names by plain string concatenation, so each path is used
    ''' with whatever trailing separator it already holds.
    ''' </summary>
    Public sgProgramLocation As String
    Public sgRSSDataFolder As String

    Public sgVocabularyFolder As String
    Public sgItemAndFeedIDFolder As String
    Public sgActiveProject As String
    Public sgSubprojectFolder As String
    Public sgReportsFolder As String
    Public sgDataFolder As String
    Public sgGenderFolder As String

    Public Const DAYS_PER_MINUTE As Short = 0
    Public Const MINUTES_PER_DAY As Short = 1440
    ''' <summary>
    ''' 7 * 1440 = 10080, which fits in a Short (maximum 32767).
    ''' </summary>
    Public Const MINUTES_PER_WEEK As Short = 7 * MINUTES_PER_DAY


    ''' <summary>
    ''' Upper bound of every per-feed array that LoadFeedDataFromRssindex allocates. After loading
    ''' it is never below 27000.
    ''' </summary>
    Public igMaxNumberOfFeeds As Integer
    ''' <summary>
    ''' Highest feed ID loaded. The arrays are used from index 1 to this value, and index 0 is left
    ''' unused.
    ''' </summary>
    Public igFeedCount As Integer
    ''' <summary>
    ''' Parallel arrays: element n of each one describes feed ID n, as read from the fields of its
    ''' rssindex.txt line.
    ''' </summary>
    Public sgFeedURL() As String
    Public sgFeedName() As String 'the feed name or account/user name
    ''' <summary>
    ''' Built on the first call to i_GetIDForFeedName and not rebuilt after that.
    ''' </summary>
    Public igFeedNameIndex() As Integer 'a sort index used in fast name retrieval
    Public sgFeedTopic() As String
    Public sgFeedCountry() As String
    Public sgFeedDescription() As String 'not yet loaded or used

    Public igFeedAge() As Integer

    ''' <summary>
    ''' Set from whether "all items\&lt;id&gt;.xml" exists. It is left at zero when that folder has
    ''' no xml files at all.
    ''' </summary>
    Public igFeedIsNonEmpty() As Integer
    Public igFeedUpdateFrequencyMins() As Integer 'how often feed is checked for updates, in minutes
    Public igFeedUpdateItemCountLastFeed() As Integer 'how many items when last checking
    Public igFeedUpdateItemCount() As Integer
    Public igFeedNonNullUpdateCount() As Integer
    Public igFeedUpdateCount() As Integer
    Public igFeedUpdateErrorCount() As Integer
    Public dgFeedLastRetrievedDate() As Date 'the date of the feed item update file - if it exists
    Public sgFeedLastHTTPHeader() As String 'the Etag or Last-Modified header
    Public bgFeedBanned() As Boolean
    ''' <summary>
    ''' True once igFeedGender holds a classification for the current feed list. While it is True,
    ''' LoadGenderInformation(False) returns without doing anything.
    ''' </summary>
    Public bgFeedGenderLoaded As Boolean = False
    ''' <summary>
    ''' Sized igFeedCount + 1 by the gender loaders, separately from the arrays sized in
    ''' LoadFeedDataFromRssindex.
    ''' </summary>
    Public igFeedGender() As Integer 'A number indicating the assumed gender of the feed owner
    ''' <summary>
    ''' Gender codes. These numbers are written as-is to genderinfo.txt, so changing one changes how
    ''' existing cache files are read. The name functions also return -9 (no label found) and -2
    ''' (name lists unavailable), which are outside this set.
    ''' </summary>
    Public MALE As Integer = 1
    Public FEMALE As Integer = -1
    Public NOGENDER As Integer = 0
    Public NONBINARY As Integer = 3
    Public MALEorFEMALE As Integer = 4
    Public IGNOREGENDER As Integer = 5
    Public MALEorFEMALEorNONBINARY As Integer = 6
    Public bgSomeFeedsBanned As Boolean
    Public fgFeedGeomeanCitations() As Double

    Public igFeedCurrentlyBeingDisplayed As Integer 'used to paint the headers text box

    Public igStopUpdatingFeeds As Integer
    Public igNumberOfFeedsSelectedForProcessing As Integer
    Public igIDofFeedSelectedForProcessing() As Integer
    Public igLogFileFileHandle As Integer ' File handle for the error log file

    Public Const ADM_URL As Integer = 0
    Public Const ADM_DOMAIN As Integer = 1
    Public Const ADM_SITE As Integer = 2
    Public Const ADM_STLD As Integer = 3
    Public Const ADM_TLD As Integer = 4

    Public bgIgnoreSentiment As Boolean = False

    Public igDaysBeforeFeedToCollect As Integer = 8
    Public igDaysAfterFeedToCollect As Integer = 2

    Public sgPostName As String = "post"

    Public igDateType As Integer '0-day, 1-month, 2-year
    ''' <summary>
    ''' Minute segments use -1, which extends the 0 to 2 range in the comment above. The unit names
    ''' and date-segment functions select on these four values.
    ''' </summary>
    Public igDateTypeMinute As Integer = -1
    Public igDateTypeDay As Integer = 0
    Public igDateTypeMonth As Integer = 1
    Public igDateTypeYear As Integer = 2

    ''' <summary>
    ''' NOGENDER gives "Unknown", while IGNOREGENDER and any unlisted code both give an empty
    ''' string.
    ''' </summary>
    Public Function s_GenderName(ByVal iGender As Integer) As String

        Select Case iGender
            Case MALE : Return "Male"
            Case FEMALE : Return "Female"
            Case MALEorFEMALE : Return "Male/Female"
            Case MALEorFEMALEorNONBINARY : Return "Male/Female/Nonbinary"
            Case NONBINARY : Return "Nonbinary"
            Case NOGENDER : Return "Unknown"
            Case IGNOREGENDER : Return ""
            Case Else : Return ""
        End Select

    End Function

    ''' <summary>
    ''' Any igDateType outside the four known values is reported as "day".
    ''' </summary>
    Public Function s_DateUnits() As String

        Select Case igDateType
            Case igDateTypeMinute : Return "minute segment"
            Case igDateTypeDay : Return "day"
            Case igDateTypeMonth : Return "month"
            Case igDateTypeYear : Return "year"
            Case Else : Return "day"
        End Select

    End Function

    ''' <summary>
    ''' Capitalised twin of s_DateUnits. The two must list the same cases so that labels agree.
    ''' </summary>
    Public Function s_DateUnitsCaps() As String

        Select Case igDateType
            Case igDateTypeMinute : Return "Minute segment"
            Case igDateTypeDay : Return "Day"
            Case igDateTypeMonth : Return "Month"
            Case igDateTypeYear : Return "Year"
            Case Else : Return "Day"
        End Select

    End Function

    Public Function s_ApplicationTechicalInfo() As String
        Return ".NET version: " & Environment.Version.ToString() & vbCrLf & "Operating system language: " & Application.CurrentCulture.TwoLetterISOLanguageName
    End Function

    ''' <summary>
    ''' When only unclassified names are wanted, the saved genders are loaded first, so the NOGENDER
    ''' test in the worker sees the previous results; otherwise every feed is reclassified. The
    ''' results are then written to genderinfo.txt and the loaded flag is set, so a later
    ''' LoadGenderInformation(False) keeps them instead of re-inferring.
    ''' </summary>
    Public Sub InferGenderFromNameEndings(ByRef sNameEnding() As String, ByRef iNameEndingGender() As Integer, ByVal iNameEndingCount As Integer, ByVal iUnmatchedChoice As Integer, ByVal bOnlyClassifyUnclassifiedNames As Boolean)
        Dim sTargetFile As String

        'Load or create an array of user information
        If bOnlyClassifyUnclassifiedNames Then LoadGenderInformation(False)
        InferGenderFromNameEndingsForProject(sNameEnding, iNameEndingGender, iNameEndingCount, iUnmatchedChoice, bOnlyClassifyUnclassifiedNames)
        ' This path must match the one used in LoadGenderInformation and
        ' LoadGenderInformationFromFeedHeaders, so that all three share one cache file.
        sTargetFile = sgRSSDataFolder & sgActiveProject & "\genderinfo.txt"
        SaveGenderInformationToFile(sTargetFile)
        bgFeedGenderLoaded = True

    End Sub

    ''' <summary>
    ''' Pulls a first name out of each feed name and classifies it by its ending. If the name has no
    ''' space, the first camel-case part is used; otherwise the text before the first space is used,
    ''' and either is cut at a later "|" or "#". For example, "JaneSmith" gives "jane" and "Dr
    ''' Who|News" gives "dr".
    ''' </summary>
    Private Sub InferGenderFromNameEndingsForProject(ByRef sNameEnding() As String, ByRef iNameEndingGender() As Integer, ByVal iNameEndingCount As Integer, ByVal iUnmatchedChoice As Integer, ByVal bOnlyClassifyUnclassifiedNames As Boolean)
        Dim iLoop As Integer
        Dim sName As String, iSpace As Integer
        Dim bMaybePersonOrBusinessName As Boolean

        ' Creates the array only when no gender data exists yet, so earlier classifications are
        ' kept when only unclassified names are being processed.
        If igFeedGender Is Nothing Then ReDim igFeedGender(igFeedCount + 1)

        For iLoop = 1 To igFeedCount
            If (Not bOnlyClassifyUnclassifiedNames OrElse igFeedGender(iLoop) = NOGENDER) Then 'only bother if to be classified
                iSpace = sgFeedName(iLoop).IndexOf(" ")
                bMaybePersonOrBusinessName = False
                ' A leading space makes IndexOf return 0, so the name is trimmed, written back
                ' into sgFeedName, and searched again.
                If iSpace = 0 Then
                    sgFeedName(iLoop) = sgFeedName(iLoop).Trim
                    iSpace = sgFeedName(iLoop).IndexOf(" ")
                End If
                If iSpace < 0 Then
                    sName = s_ExtractFirstPartOfCamelCase(sgFeedName(iLoop)).ToLower()
                    bMaybePersonOrBusinessName = True
                End If
                If iSpace > 0 Then
                    sName = sgFeedName(iLoop).Substring(0, iSpace).ToLower()
                    bMaybePersonOrBusinessName = True
                End If
                'Do a cludge to try to take out business names
                If sName.IndexOf("|") > 0 Then sName = sName.Substring(0, sName.IndexOf("|"))
                If sName.IndexOf("#") > 0 Then sName = sName.Substring(0, sName.IndexOf("#"))
                ' A one-letter result such as "j" from "J Smith" is treated as unclassifiable and
                ' set to NOGENDER instead of being matched against endings.
                If bMaybePersonOrBusinessName AndAlso sName.Length > 1 Then
                    igFeedGender(iLoop) = i_InferGenderFromNameEndings(sName, sNameEnding, iNameEndingGender, iNameEndingCount, iUnmatchedChoice)
                Else
                    igFeedGender(iLoop) = NOGENDER
                End If
            End If
        Next 'loop around feed list

    End Sub

    ''' <summary>
    ''' Rebuilds genders from item text instead of names. For each feed, the item with the lowest ID
    ''' is fetched from its day file, and the character after "|@@" decides the code: m gives MALE,
    ''' f gives FEMALE, anything else gives NOGENDER. Any old cache is deleted first and a fresh one
    ''' is written at the end. The form title shows progress.
    ''' </summary>
    Public Sub LoadGenderInformationFromFeedHeaders(ByRef frmForm As Windows.Forms.Form)
        Dim sTargetFile As String, iLoop As Integer
        Dim iThreadId As Integer, iFeedID As Integer, iLastFeedDayDone As Integer
        Dim bLastFeedDone() As Boolean, sLine As String
        Dim sGender As String, iGenderCol As Integer

        'Returns a gender for each actor, in the original order
        modRSSItemFeedIndex.LoadAllItemFeedIndexes()
        sTargetFile = sgRSSDataFolder & sgActiveProject & "\genderinfo.txt"
        ' Reallocating clears every entry to 0, which is NOGENDER, so feeds that have no items
        ' stay unknown.
        ReDim igFeedGender(igFeedCount + 1)
        If File.Exists(sTargetFile) Then
            File.Delete(sTargetFile)
            Application.DoEvents()
        End If

        For iLoop = 1 To igFeedCount
            igFeedGender(iLoop) = NOGENDER
        Next 'loop around feed list

        'Go through all of the feeds 
        ReDim bLastFeedDone(igFeedCount)

        ' Items are scanned in ID order, so the first item met for each feed is the one that
        ' decides its gender.
        For iThreadId = 1 To modRSSTimeSeries.igLastFeedItemIDUsed
            iFeedID = modRSSItemFeedIndex.igFeedOfItem(iThreadId)
            ' Progress is shown every 1000 items; for example, item 5000 of 20000 shows "5000
            ' 25.00%".
            If iThreadId Mod 1000 = 0 Then
                frmForm.Text = iThreadId & " " & Format(iThreadId / modRSSTimeSeries.igLastFeedItemIDUsed, "0.00%")
                Application.DoEvents()
            End If
            If Not bLastFeedDone(iFeedID) Then 'so we do each feed once only
                ' The item's day picks which ordered time-series file is read to get the item's
                ' text line.
                iLastFeedDayDone = modRSSTimeSeries.i_DayOfItem(iThreadId)
                sLine = modSingleFeedAnalysis.s_GetFeedItemFastSequentialForwardAccess(sgRSSDataFolder & sgActiveProject & "time series plain text\" & modRSSTimeSeries.sgOrderedTimeSeriesFileName(iLastFeedDayDone) & ".xml", iThreadId, False, Nothing)
                iGenderCol = sLine.IndexOf("|@@")
                ' The marker must not start the line, and at least one character must follow it,
                ' because iGenderCol < Length - 3 means iGenderCol + 3 is a valid index. For
                ' example, "...|@@F..." yields "f" and FEMALE.
                If iGenderCol > 0 AndAlso iGenderCol < sLine.Length - 3 Then
                    sGender = sLine.Substring(iGenderCol + 3, 1).ToLower()
                    Select Case sGender
                        Case "m" : igFeedGender(iFeedID) = MALE
                        Case "f" : igFeedGender(iFeedID) = FEMALE
                        Case Else : igFeedGender(iFeedID) = NOGENDER
                    End Select
                Else
                    igFeedGender(iFeedID) = NOGENDER
                End If
                bLastFeedDone(iFeedID) = True
            End If
        Next 'loop around feed list

        SaveGenderInformationToFile(sTargetFile)

    End Sub

    ''' <summary>
    ''' Returns at once if genders are loaded and no reclassification is asked for. Otherwise it
    ''' clears igFeedGender and either reads the cache file or, when there is none, infers genders
    ''' from name lists and writes a new cache. The name-file parameters are ByRef, so the caller
    ''' receives the paths actually chosen.
    ''' </summary>
    Public Sub LoadGenderInformation(ByVal bReclassifyAllNames As Boolean, Optional ByRef sMaleFile As String = "", Optional ByRef sFemaleFile As String = "", Optional ByVal bOnlyClassifyPreviouslyUngenderedNames As Boolean = False)
        Dim sTargetFile As String

        If bgFeedGenderLoaded And bReclassifyAllNames = False Then Exit Sub
        sTargetFile = sgRSSDataFolder & sgActiveProject & "\genderinfo.txt"
        ' Every entry is reset to NOGENDER before either the file load or the inference fills it.
        ReDim igFeedGender(igFeedCount + 1)
        ' Deleting the cache is what forces the inference branch below when reclassifying.
        If bReclassifyAllNames AndAlso File.Exists(sTargetFile) Then
            File.Delete(sTargetFile)
            Application.DoEvents()
        End If
        If File.Exists(sTargetFile) Then
            LoadGenderInformationFromFile(sTargetFile)
        Else
            If sMaleFile = "" Then sMaleFile = sgRSSDataFolder & "\Male Names.txt" 'the working vocab
            If sFemaleFile = "" Then sFemaleFile = sgRSSDataFolder & "\Female Names.txt" 'the working vocab
            ' The copy in the project data folder is preferred, and the gender folder copy is used
            ' only when that one is missing.
            If Not File.Exists(sMaleFile) Then sMaleFile = sgGenderFolder & "Male Names.txt" 'the standard vocab
            If Not File.Exists(sFemaleFile) Then sFemaleFile = sgGenderFolder & "Female Names.txt" 'the standard vocab
            InferGenderFromNames(sMaleFile, sFemaleFile, bOnlyClassifyPreviouslyUngenderedNames)
            SaveGenderInformationToFile(sTargetFile)
        End If

    End Sub

    ''' <summary>
    ''' Produces a 1-based, lowercase, trimmed and sorted name array so that the binary search in
    ''' modFind can be used on it. The count is first set to the file's line count to size the
    ''' array, then reset and recounted so that it ends as the number of non-blank lines only.
    ''' </summary>
    Public Sub ReadAndSortGenderedNames(ByRef sGenderedNamesFile As String, ByRef sGenderedNames() As String, ByRef iGenderedNamesCount As Integer)
        Dim Reader As StreamReader
        Dim sLine As String

        'Creates a sorted list of names
        iGenderedNamesCount = modBasicFileOperations.i_CountLinesInFile(sGenderedNamesFile, False)
        ' One spare slot beyond the line count, because entries start at index 1.
        ReDim sGenderedNames(iGenderedNamesCount + 1)
        Reader = New StreamReader(sGenderedNamesFile)
        sLine = Reader.ReadLine()
        iGenderedNamesCount = 0
        While Not sLine Is Nothing
            If sLine <> "" Then
                iGenderedNamesCount = iGenderedNamesCount + 1
                sGenderedNames(iGenderedNamesCount) = sLine.ToLower.Trim()
            End If
            sLine = Reader.ReadLine()
        End While
        Reader.Close()
        Application.DoEvents()
        ' Only slots 1 to the count are sorted, so unused trailing slots do not disturb the order.
        Sort.QuickSortStrings(sGenderedNames, 1, iGenderedNamesCount, 0)

    End Sub

    ''' <summary>
    ''' Downloads the male and female name lists and writes each to the path given. Any exception
    ''' during either download or write jumps to FallBack, which opens a download page and shows
    ''' manual unpacking instructions. If the second download fails, the first file may already have
    ''' been written.
    ''' </summary>
    Public Sub DownloadSentimentAndGenderAndVocabularyFolders(ByRef sMaleFile As String, ByRef sFemaleFile As String)
        Dim sURL As String, sContent As String, Writer As StreamWriter

        Try
            'Male names
            sURL = twitter.sgMozdehUrl & "MaleNames.txt"
            sContent = JSON.s_GetPageWaitAndTryAgainIfCantGetSimple(sURL, Nothing)
            Writer = New StreamWriter(sMaleFile)
            Writer.WriteLine(sContent)
            Writer.Close()

            'Female names
            sURL = twitter.sgMozdehUrl & "FemaleNames.txt"
            sContent = JSON.s_GetPageWaitAndTryAgainIfCantGetSimple(sURL, Nothing)
            Writer = New StreamWriter(sFemaleFile)
            Writer.WriteLine(sContent)
            Writer.Close()
        Catch ex As Exception
            GoTo FallBack
        End Try

        ' The success path must leave here so that the fallback instructions are not shown.
        Exit Sub

FallBack:
        'If the download fails, we have to give people these instructions, in case the plaintextserver is down
        Try
            ' A failure to open the page is ignored so that the instructions below are still
            ' shown.
            Process.Start("https://downloads.example/textanalysis/")
        Catch ex As Exception
        End Try
        MsgBox("(1) Download the zipfile SentimentAndGender_subfolders_of_moz_data.zip from https://downloads.example/textanalysis/" & vbCrLf _
               & "(2) Copy the zipfile to the folder inside the moz_data folder created by Mozdeh in its current folder" & vbCrLf _
               & "(3) Unzip the folder in its new locaton" & vbCrLf _
               & "(4) Make sure that the unzipped folders _gender, vocabularies, SentiStrength_data are are direct subfolders of moz_data, not sub-subfolders" & vbCrLf _
               & "(4) In other words, moz_data\_gender, moz_data\vocabularies, moz_data\SentiStrength_data" & vbCrLf _
               & "Then click OK to continue")


    End Sub


    ''' <summary>
    ''' Classifies feed owners by first name. A name that carries an explicit label (see
    ''' i_MaleFemaleUnknownUser) is used first, then the sorted male list, then the female list. A
    ''' name found in both lists therefore counts as male.
    ''' </summary>
    Private Sub InferGenderFromNames(ByRef sMaleFile As String, ByRef sFemaleFile As String, ByVal bOnlyClassifyPreviouslyUngenderedNames As Boolean)
        Dim iLoop As Integer
        Dim sName As String, iSpace As Integer
        Dim bMaybePersonOrBusinessName As Boolean
        Dim sMaleNames() As String, iMaleNameCount As Integer
        Dim sFemaleNames() As String, iFemaleNameCount As Integer
        Dim iMaleOrFemale As Integer

        'gets a gender add-on for each actor 
        Do While (Not File.Exists(sMaleFile) OrElse Not File.Exists(sFemaleFile))
            If MsgBox("No gender information found! Download files of gender information for common USA male and female first names to help?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DownloadSentimentAndGenderAndVocabularyFolders(sMaleFile, sFemaleFile)
            Else
                If MsgBox("Please create a plain text file of male firstnames, one per line, no spaces, and save it at" & vbCrLf & sMaleFile _
                          & vbCrLf & " and a similar file for female names at" & vbCrLf & sFemaleFile & vbCrLf & vbCrLf _
                          & "Then click OK, or cancel to avoid all gender calculations.", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
        Loop
        ReadAndSortGenderedNames(sMaleFile, sMaleNames, iMaleNameCount)
        ReadAndSortGenderedNames(sFemaleFile, sFemaleNames, iFemaleNameCount)

        For iLoop = 1 To igFeedCount
            If (Not bOnlyClassifyPreviouslyUngenderedNames OrElse igFeedGender(iLoop) = NOGENDER) Then 'only bother if to be classified
                iSpace = sgFeedName(iLoop).IndexOf(" ")
                bMaybePersonOrBusinessName = False
                If iSpace = 0 Then
                    sgFeedName(iLoop) = sgFeedName(iLoop).Trim
                    iSpace = sgFeedName(iLoop).IndexOf(" ")
                End If
                If iSpace < 0 Then
                    ' "@" is removed before splitting, so "@JohnSmith" gives "john". This differs
                    ' from the name-ending classifier, which keeps "@".
                    sName = s_ExtractFirstPartOfCamelCase(sgFeedName(iLoop).Replace("@", "")).ToLower()
                    bMaybePersonOrBusinessName = True
                End If
                If iSpace > 0 Then
                    sName = sgFeedName(iLoop).Substring(0, iSpace).Replace("@", "").ToLower()
                    bMaybePersonOrBusinessName = True
                End If
                'Do a cludge to try to take out business names
                If sName.IndexOf("|") > 0 Then sName = sName.Substring(0, sName.IndexOf("|"))
                If sName.IndexOf("#") > 0 Then sName = sName.Substring(0, sName.IndexOf("#"))
                If bMaybePersonOrBusinessName AndAlso sName.Length > 1 Then
                    ' -9 means the name carried no gender label, so the name lists decide.
                    iMaleOrFemale = i_MaleFemaleUnknownUser(sName)
                    If iMaleOrFemale <> -9 Then
                        igFeedGender(iLoop) = iMaleOrFemale
                    Else
                        If modFind.i_FindStringPositionInSortedArray(sName, sMaleNames, 1, iMaleNameCount) > 0 Then
                            igFeedGender(iLoop) = MALE
                        ElseIf modFind.i_FindStringPositionInSortedArray(sName, sFemaleNames, 1, iFemaleNameCount) > 0 Then
                            igFeedGender(iLoop) = FEMALE
                        Else
                            igFeedGender(iLoop) = NOGENDER
                        End If
                    End If
                Else
                    igFeedGender(iLoop) = NOGENDER
                End If
            End If
        Next 'loop around feed list
        ' The flag is set only after a full pass, so the early Cancel exit above leaves it as it
        ' was.
        bgFeedGenderLoaded = True

    End Sub

    ''' <summary>
    ''' Uses the same first-name rules as the classifiers but returns the name instead of
    ''' classifying it. For example, "Mary Jones" gives "mary" and "BobLee#x" gives "bob". Because
    ''' sFullName is ByRef, a name with a leading space is trimmed in the caller's variable too.
    ''' </summary>
    Public Function s_FirstNameFromTwitterName(ByRef sFullName As String) As String
        Dim iSpace As Integer
        Dim sName As String = ""

        iSpace = sFullName.IndexOf(" ")
        If iSpace = 0 Then
            sFullName = sFullName.Trim
            iSpace = sFullName.IndexOf(" ")
        End If
        If iSpace < 0 Then sName = s_ExtractFirstPartOfCamelCase(sFullName).ToLower()
        If iSpace > 0 Then sName = sFullName.Substring(0, iSpace).ToLower()
        If sName.IndexOf("|") > 0 Then sName = sName.Substring(0, sName.IndexOf("|"))
        If sName.IndexOf("#") > 0 Then sName = sName.Substring(0, sName.IndexOf("#"))
        Return sName

    End Function

    ''' <summary>
    ''' Only MALE and FEMALE are named. Every other value, including -2, -9 and NONBINARY, reads
    ''' "Unknown".
    ''' </summary>
    Public Function s_GenderedUsername(ByVal iGender As Integer) As String

        Select Case iGender
            Case MALE : Return "Male"
            Case FEMALE : Return "Female"
            Case Else : Return "Unknown"
        End Select

    End Function

    ''' <summary>
    ''' Runs the name-list inference and then labels the result with the code-based overload.
    ''' </summary>
    Public Function s_GenderedUsername(ByRef sUserName As String, ByRef sMaleFile As String, ByRef sFemaleFile As String) As String

        Return s_GenderedUsername(i_InferGenderFromName(sUserName, sMaleFile, sFemaleFile))

    End Function

    'Returns 1 for male, -1 for female, 0 for unknown
    Public Function i_MaleFemaleUnknownUser(ByRef sUserName As String) As Integer
        ' iFound holds the position of each marker tested. Whenever none of the labels below
        ' applies, the result is -9, and callers then fall back to the name lists.
        Dim iFound As Integer
        'Note that the order is important. Do not change

        If sUserName Is Nothing OrElse sUserName.Length < 4 Then Return -9

        ' Exact lowercase labels are matched first. Input shorter than 4 characters has already
        ' returned -9, and "male" is exactly 4 characters, so it still reaches this check.
        Select Case sUserName
            Case "female" : Return FEMALE
            Case "male" : Return MALE
            Case "unknown" : Return NOGENDER
            Case Else
        End Select

        ' The capitalised markers are case-sensitive and may start at position 0 or 1, which
        ' allows one leading character such as "@". Lowercased input can therefore only match the
        ' exact labels above.
        iFound = sUserName.IndexOf("Unknown")
        If iFound = 0 Or iFound = 1 Then Return NOGENDER

        ' "ale" is common to both "Male" and "Female", so a name without it cannot match any of
        ' the later tests.
        iFound = sUserName.IndexOf("ale")
        If iFound < 0 Then Return -9 'quick check to continue or exit

        ' "Female" is tested before "Male"; for example, "@FemaleVoice" gives FEMALE here.
        iFound = sUserName.IndexOf("Female")
        If iFound = 0 Or iFound = 1 Then Return FEMALE

        iFound = sUserName.IndexOf("Male")
        ' "Male" counts only at the end of the name or when followed by a digit. So "Male" and
        ' "Male7" give MALE, while "Malcolm" is not matched and gives -9.
        If iFound = 0 Or iFound = 1 Then
            If iFound + 4 >= sUserName.Length Then Return MALE
            Select Case sUserName.Substring(iFound + 4, 1)
                Case "0" To "9" : Return MALE 'the next characrter after Male in the user name is a number or there is no next character
                Case Else : Return -9
            End Select
        End If

        Return -9

    End Function

    ''' <summary>
    ''' Looks for an explicit label first, then searches name lists that are loaded once into static
    ''' arrays and kept for every later call. The file paths matter only on the load; later calls
    ''' ignore them. If the lists cannot be found, bLoaded turns False, and every later call that
    ''' finds no label returns -2 without prompting again.
    ''' </summary>
    Public Function i_InferGenderFromName(ByRef sUserName As String, ByRef sMaleFile As String, ByRef sFemaleFile As String) As Integer
        'returns 1 for male, -1 for female, 0 for unknown

        Static bLoaded As Boolean = True

        Static sMaleNames() As String
        Static iMaleNameCount As Integer

        Static sFemaleNames() As String
        Static iFemaleNameCount As Integer

        Dim sLine As String
        Dim iPos As Integer, sName As String, bMaybePersonOrBusinessName As Boolean

        Dim iMaleOrFemale As Integer

        iMaleOrFemale = i_MaleFemaleUnknownUser(sUserName)
        If iMaleOrFemale <> -9 Then Return iMaleOrFemale

        If bLoaded = False Then Return -2

        ' Zero total names means nothing is loaded yet. Two empty files also leave the totals at
        ' zero, so the load is then repeated on each call.
        If iMaleNameCount + iFemaleNameCount = 0 Then 'ensure only loaded once
            If Not File.Exists(sMaleFile) OrElse Not File.Exists(sFemaleFile) Then
                If MsgBox("No gender information found! Download lists of gender of common USA male and female first names to help?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    DownloadSentimentAndGenderAndVocabularyFolders(sMaleFile, sFemaleFile)
                End If
            End If
            ' The files are checked again after the optional download, because the user may have
            ' declined or the download may have failed.
            If Not File.Exists(sMaleFile) OrElse Not File.Exists(sFemaleFile) Then
                bLoaded = False
                Return -2
            End If

            iMaleNameCount = modBasicFileOperations.i_CountLinesInFile(sMaleFile, False)
            iFemaleNameCount = modBasicFileOperations.i_CountLinesInFile(sFemaleFile, False)
            ReDim sMaleNames(iMaleNameCount + 1)
            ReDim sFemaleNames(iFemaleNameCount + 1)

            Dim Reader As New StreamReader(sMaleFile)
            sLine = Reader.ReadLine()
            iMaleNameCount = 0
            While Not sLine Is Nothing
                If sLine <> "" Then
                    iMaleNameCount = iMaleNameCount + 1
                    sMaleNames(iMaleNameCount) = sLine.ToLower.Trim()
                End If
                sLine = Reader.ReadLine()
            End While
            Reader.Close()
            Application.DoEvents()
            Sort.QuickSortStrings(sMaleNames, 1, iMaleNameCount, 0)

            Reader = New StreamReader(sFemaleFile)
            sLine = Reader.ReadLine()
            iFemaleNameCount = 0
            While Not sLine Is Nothing
                If sLine <> "" Then
                    iFemaleNameCount = iFemaleNameCount + 1
                    sFemaleNames(iFemaleNameCount) = sLine.ToLower.Trim()
                End If
                sLine = Reader.ReadLine()
            End While
            Reader.Close()
            Application.DoEvents()
            Sort.QuickSortStrings(sFemaleNames, 1, iFemaleNameCount, 0)
        End If

        ' Works on a copy, so unlike the feed classifiers it does not trim the caller's string. It
        ' also cuts at "@", so "jane@home" gives "jane".
        iPos = sUserName.IndexOf(" ")
        bMaybePersonOrBusinessName = False
        If iPos = 0 Then
            sName = sUserName.Trim()
            iPos = sName.IndexOf(" ")
        Else
            sName = sUserName
        End If
        If iPos < 0 Then
            sName = s_ExtractFirstPartOfCamelCase(sName).ToLower()
            bMaybePersonOrBusinessName = True
        End If
        If iPos > 0 Then
            sName = sName.Substring(0, iPos).ToLower()
            bMaybePersonOrBusinessName = True
        End If
        'Do a cludge to try to take out business names
        If sName.IndexOf("|") > 0 Then sName = sName.Substring(0, sName.IndexOf("|"))
        If sName.IndexOf("#") > 0 Then sName = sName.Substring(0, sName.IndexOf("#"))
        If sName.IndexOf("@") > 0 Then sName = sName.Substring(0, sName.IndexOf("@"))

        ' Male is searched before female, so a name found in both lists returns MALE.
        If bMaybePersonOrBusinessName AndAlso sName.Length > 1 Then
            If modFind.i_FindStringPositionInSortedArray(sName, sMaleNames, 1, iMaleNameCount) > 0 Then
                Return MALE
            ElseIf modFind.i_FindStringPositionInSortedArray(sName, sFemaleNames, 1, iFemaleNameCount) > 0 Then
                Return FEMALE
            Else
                Return NOGENDER
            End If
        Else
            Return NOGENDER
        End If

    End Function

    ''' <summary>
    ''' Prompts until both files exist, or until the user cancels. Cancel returns with the files
    ''' possibly still missing, so callers have to check for them again.
    ''' </summary>
    Private Sub DownloadGenderFilesIfNecessary(ByRef sMaleFile As String, ByRef sFemaleFile As String)

        Do While (Not File.Exists(sMaleFile) OrElse Not File.Exists(sFemaleFile))
            If MsgBox("No gender information found! Download files of gender information for common USA male and female first names to help?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DownloadSentimentAndGenderAndVocabularyFolders(sMaleFile, sFemaleFile)
            Else
                If MsgBox("Please create a plain text file of male firstnames, one per line, no spaces, and save it at" & vbCrLf & sMaleFile _
                          & vbCrLf & " and a similar file for female names at" & vbCrLf & sFemaleFile & vbCrLf & vbCrLf _
                          & "Then click OK, or cancel to avoid all gender calculations.", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Same loading rules as ReadAndSortGenderedNames: 1-based, lowercased, trimmed, blank lines
    ''' skipped, sorted from 1 to the count.
    ''' </summary>
    Private Sub ReadSortGenderNames(ByRef sMaleOrFemaleFile As String, ByRef sGenderNames() As String, ByRef iGenderNamesCount As Integer)
        Dim Reader As StreamReader
        Dim sLine As String

        iGenderNamesCount = modBasicFileOperations.i_CountLinesInFile(sMaleOrFemaleFile, False)
        ReDim sGenderNames(iGenderNamesCount + 1)

        Reader = New StreamReader(sMaleOrFemaleFile)
        sLine = Reader.ReadLine()
        iGenderNamesCount = 0
        While Not sLine Is Nothing
            If sLine <> "" Then
                iGenderNamesCount = iGenderNamesCount + 1
                sGenderNames(iGenderNamesCount) = sLine.ToLower.Trim()
            End If
            sLine = Reader.ReadLine()
        End While
        Reader.Close()
        Application.DoEvents()
        Sort.QuickSortStrings(sGenderNames, 1, iGenderNamesCount, 0)

    End Sub

    ''' <summary>
    ''' Reads a tab-separated file whose iNameCol column (0-based) holds "Last, First" and writes
    ''' each line to the target with M, F or U and a tab in front. Lines with too few columns are
    ''' left out of the output. For example, "Smith, Jane Ann" gives "jane", which is looked up in
    ''' the lists.
    ''' </summary>
    Public Sub InferGenderFromNames_IndividualFileLastCommaFirst(ByRef sSourceFile As String, ByVal iNameCol As Integer, ByRef sMaleFile As String, ByRef sFemaleFile As String, ByRef sTargetFile As String)
        Dim Reader As StreamReader
        Dim Writer As StreamWriter
        Dim sLine As String, sCols() As String
        Dim sName As String, iComma As Integer, iSpace As Integer
        Dim bMaybePersonOrBusinessName As Boolean
        Dim sMaleNames() As String, iMaleNameCount As Integer
        Dim sFemaleNames() As String, iFemaleNameCount As Integer

        If sMaleFile = "" Then sMaleFile = sgRSSDataFolder & "\Male Names.txt"
        If sFemaleFile = "" Then sFemaleFile = sgRSSDataFolder & "\Female Names.txt"

        DownloadGenderFilesIfNecessary(sMaleFile, sFemaleFile)
        ' The user may have cancelled the prompt loop, so the files are checked again before
        ' reading them.
        If Not File.Exists(sMaleFile) OrElse Not File.Exists(sFemaleFile) Then Exit Sub
        ReadSortGenderNames(sMaleFile, sMaleNames, iMaleNameCount)
        ReadSortGenderNames(sFemaleFile, sFemaleNames, iFemaleNameCount)

        Reader = New StreamReader(sSourceFile)
        Writer = New StreamWriter(sTargetFile)
        sLine = Reader.ReadLine()
        While Not sLine Is Nothing
            sCols = sLine.Split(vbTab)
            If UBound(sCols) >= iNameCol Then
                iComma = sCols(iNameCol).IndexOf(",")
                bMaybePersonOrBusinessName = False
                ' The comma must not be the first character and must have more than three
                ' characters after it, since iComma < Length - 3. "Li, Bo" passes (comma at 2,
                ' length 6), but "Li,Bo" fails (2 < 2 is false) and is written as U.
                If iComma > 0 AndAlso iComma < sCols(iNameCol).Length - 3 Then
                    sName = sCols(iNameCol).Substring(iComma + 1).Trim.ToLower
                    iSpace = sName.IndexOf(" ")
                    ' Only the first word after the comma is kept, so a middle name is dropped.
                    If iSpace > 0 Then sName = sName.Substring(0, iSpace)
                    If sName.Length > 1 Then bMaybePersonOrBusinessName = True
                End If
                If bMaybePersonOrBusinessName Then
                    If modFind.i_FindStringPositionInSortedArray(sName, sMaleNames, 1, iMaleNameCount) > 0 Then
                        Writer.WriteLine("M" & vbTab & sLine)
                    ElseIf modFind.i_FindStringPositionInSortedArray(sName, sFemaleNames, 1, iFemaleNameCount) > 0 Then
                        Writer.WriteLine("F" & vbTab & sLine)
                    Else
                        Writer.WriteLine("U" & vbTab & sLine)
                    End If
                Else
                    Writer.WriteLine("U" & vbTab & sLine)
                End If
            End If
            sLine = Reader.ReadLine()
        End While
        Reader.Close()
        Writer.Close()

    End Sub

    ''' <summary>
    ''' Same output format as the "Last, First" version, but the name is taken the way the feed
    ''' classifiers do it: the first word, or the first camel-case part, cut at "|". Unlike the feed
    ''' loop, it does not cut at "#".
    ''' </summary>
    Public Sub InferGenderFromNames_IndividualFile(ByRef sSourceFile As String, ByVal iNameCol As Integer, ByRef sMaleFile As String, ByRef sFemaleFile As String, ByRef sTargetFile As String)
        Dim Reader As StreamReader
        Dim Writer As StreamWriter
        Dim sLine As String, sCols() As String
        Dim sName As String, iSpace As Integer
        Dim bMaybePersonOrBusinessName As Boolean
        Dim sMaleNames() As String, iMaleNameCount As Integer
        Dim sFemaleNames() As String, iFemaleNameCount As Integer

        If sMaleFile = "" Then sMaleFile = sgRSSDataFolder & "\Male Names.txt"
        If sFemaleFile = "" Then sFemaleFile = sgRSSDataFolder & "\Female Names.txt"

        DownloadGenderFilesIfNecessary(sMaleFile, sFemaleFile)
        If Not File.Exists(sMaleFile) OrElse Not File.Exists(sFemaleFile) Then Exit Sub
        ReadSortGenderNames(sMaleFile, sMaleNames, iMaleNameCount)
        ReadSortGenderNames(sFemaleFile, sFemaleNames, iFemaleNameCount)

        Reader = New StreamReader(sSourceFile)
        Writer = New StreamWriter(sTargetFile)
        sLine = Reader.ReadLine()
        While Not sLine Is Nothing
            sCols = sLine.Split(vbTab)
            If UBound(sCols) >= iNameCol Then
                iSpace = sCols(iNameCol).IndexOf(" ")
                bMaybePersonOrBusinessName = False
                If iSpace = 0 Then
                    ' Only the column copy is trimmed; the line written out is the original sLine.
                    sCols(iNameCol) = sCols(iNameCol).Trim
                    iSpace = sCols(iNameCol).IndexOf(" ")
                End If
                If iSpace < 0 Then
                    sName = s_ExtractFirstPartOfCamelCase(sCols(iNameCol)).ToLower()
                    bMaybePersonOrBusinessName = True
                End If
                If iSpace > 0 Then
                    sName = sCols(iNameCol).Substring(0, iSpace).ToLower()
                    bMaybePersonOrBusinessName = True
                End If
                'Do a cludge to try to take out business names
                If sName.IndexOf("|") > 0 Then sName = sName.Substring(0, sName.IndexOf("|"))
                If bMaybePersonOrBusinessName AndAlso sName.Length > 1 Then
                    If modFind.i_FindStringPositionInSortedArray(sName, sMaleNames, 1, iMaleNameCount) > 0 Then
                        Writer.WriteLine("M" & vbTab & sLine)
                    ElseIf modFind.i_FindStringPositionInSortedArray(sName, sFemaleNames, 1, iFemaleNameCount) > 0 Then
                        Writer.WriteLine("F" & vbTab & sLine)
                    Else
                        Writer.WriteLine("U" & vbTab & sLine)
                    End If
                Else
                    Writer.WriteLine("U" & vbTab & sLine)
                End If
            End If
            sLine = Reader.ReadLine()
        End While
        Reader.Close()
        Writer.Close()

    End Sub

    ''' <summary>
    ''' Cuts at the first "_" if it is not the first character, then returns the text before the
    ''' first uppercase letter or digit found after position 0. For example, "JaneSmith" gives
    ''' "Jane", "jane_smith" gives "jane", "bob42" gives "bob" and "ABC" gives "A". Nothing, and
    ''' strings shorter than 2 characters, are returned unchanged.
    ''' </summary>
    Public Function s_ExtractFirstPartOfCamelCase(ByVal sText As String) As String
        Dim iPos As Integer

        If sText Is Nothing OrElse sText.Length < 2 Then Return sText
        iPos = sText.IndexOf("_")
        If iPos > 0 Then sText = sText.Substring(0, iPos)
        For iPos = 1 To sText.Length - 1
            If Char.IsUpper(sText.Substring(iPos, 1)) Then Return sText.Substring(0, iPos)
            If Char.IsDigit(sText.Substring(iPos, 1)) Then Return sText.Substring(0, iPos)
        Next
        Return sText

    End Function

    ''' <summary>
    ''' Line n of the file goes into igFeedGender(n), and Val turns any non-numeric line into 0,
    ''' which is NOGENDER. The caller must first size the array to hold every line, as
    ''' LoadGenderInformation does.
    ''' </summary>
    Private Sub LoadGenderInformationFromFile(ByRef sFile As String)
        Dim Reader As StreamReader
        Dim sLine As String, iLoop As Integer

        Reader = New StreamReader(sFile)
        sLine = Reader.ReadLine()
        iLoop = 0
        While Not sLine Is Nothing
            iLoop = iLoop + 1
            igFeedGender(iLoop) = Val(sLine)
            sLine = Reader.ReadLine()
        End While
        Reader.Close()

        bgFeedGenderLoaded = True
    End Sub

    ''' <summary>
    ''' Writes one code per line for feeds 1 to igFeedCount, in the same index order that
    ''' LoadGenderInformationFromFile reads them back. Any existing file is overwritten.
    ''' </summary>
    Public Sub SaveGenderInformationToFile(ByRef sFile As String)
        Dim Writer As StreamWriter
        Dim iLoop As Integer

        Writer = New StreamWriter(sFile, False)
        For iLoop = 1 To igFeedCount
            Writer.WriteLine(igFeedGender(iLoop))
        Next
        Writer.Close()

    End Sub

    Public Function s_CurrentProjectAndSubproject() As String

        ' Builds the ": project" suffix, and adds the subproject name when one is selected.
        If bgSubProjectSelected Then
            Return ": " & zPARSEURL.s_Chop(sgActiveProject) & " " & sgSubProjectName
        Else
            Return ": " & zPARSEURL.s_Chop(sgActiveProject)
        End If

    End Function

    ''' <summary>
    ''' Fills the per-feed arrays from rssindex.txt. Each line holds an ID, URL, update minutes,
    ''' topic and name separated by tabs, with an optional fifth tab followed by a country. If the
    ''' index is missing, it first tries to build one from a search-results file or from comment
    ''' files in the _Temp folder, and it ends the program when neither exists. It also flags feeds
    ''' that have an item file.
    ''' </summary>
    Public Sub LoadFeedDataFromRssindex()
        Dim sFile As String, sLine As String, iDashPos As Integer
        Dim iTabPos As Integer, iTabPos2 As Integer, iTabPos3 As Integer, iTabPos4 As Integer, iLoop As Integer
        Dim iFeedPos As Integer, iReply As Integer
        Dim bSegmentBySentence As Boolean, bSegmentByParagraph As Boolean
        Dim bTabChecksOK As Boolean = True
        Dim bFeedpostWarningGiven As Boolean = False

        'loads the data in all feeds into array...
        sFile = sgRSSDataFolder & sgActiveProject & "rssindex.txt"
        igFeedCount = 0
        If Not File.Exists(sFile) Then
            Dim sTwitterResultsFile As String = sgRSSDataFolder & sgActiveProject & "TwitterSearches_Tweets.txt"
            If File.Exists(sTwitterResultsFile) Then
                Call twitterMonitor.ConvertAndProcessTwitterFile(sTwitterResultsFile, 2, "", "en", False, Nothing)
            ElseIf Directory.Exists(sgRSSDataFolder & sgActiveProject & "_Temp") Then 'Convert YouTube Comments
                Call twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sgRSSDataFolder & sgActiveProject & "_Temp", "*.comments.txt", "", "", "", 8, 0, 7, 6, 4, 0, 2, 1, -1, sgRSSDataFolder & sgActiveProject, True, False, True, False, 0, False, False, False, False, False, 0, 0, Date.MinValue, Date.MinValue, False, 1, False, False, False, twitterMonitor.i_TextSegmentationValue(bSegmentBySentence, bSegmentByParagraph), -1, -1, Nothing)
                Try
                    Dim Writer As New StreamWriter(sgRSSDataFolder & sgActiveProject & "about.txt", True)
                    Writer.WriteLine("YouTube comments")
                    Writer.Close()
                Catch ex As Exception
                End Try
            Else
                ' End terminates the whole application, not just this load.
                MsgBox("Can't load project because " & sFile & " is missing")
                End
            End If
        End If
        ' Counted before the file is checked again, because the conversion branches above are
        ' expected to create it.
        igMaxNumberOfFeeds = i_CountLinesInFile(sFile, False)
        If Not File.Exists(sFile) Then
            MsgBox("Can't load project because " & sFile & " is missing")
            End
        End If

        ' Arrays are never sized below 27000 slots, so a 500-line index still gets arrays with
        ' indexes 0 to 27000.
        If igMaxNumberOfFeeds < 27000 Then igMaxNumberOfFeeds = 27000
        ReDim sgFeedURL(igMaxNumberOfFeeds)
        ReDim sgFeedName(igMaxNumberOfFeeds)
        ReDim sgFeedTopic(igMaxNumberOfFeeds)
        ReDim sgFeedCountry(igMaxNumberOfFeeds)
        ReDim igFeedIsNonEmpty(igMaxNumberOfFeeds)
        ReDim igFeedUpdateFrequencyMins(igMaxNumberOfFeeds)
        ReDim igFeedUpdateItemCountLastFeed(igMaxNumberOfFeeds)
        ReDim igFeedUpdateItemCount(igMaxNumberOfFeeds)
        ReDim igFeedNonNullUpdateCount(igMaxNumberOfFeeds)
        ReDim igFeedUpdateCount(igMaxNumberOfFeeds)
        ReDim igFeedUpdateErrorCount(igMaxNumberOfFeeds)
        ReDim dgFeedLastRetrievedDate(igMaxNumberOfFeeds)
        ReDim sgFeedLastHTTPHeader(igMaxNumberOfFeeds)
        ReDim bgFeedBanned(igMaxNumberOfFeeds)
        ReDim igIDofFeedSelectedForProcessing(igMaxNumberOfFeeds)

        Dim Reader As StreamReader = New StreamReader(sFile)

        sLine = Reader.ReadLine()
        While Not sLine Is Nothing
            If sLine <> "" Then
                ' Despite its name, iDashPos is the 1-based position of the first tab, and the
                ' next four positions are found from it.
                iDashPos = InStr(sLine, vbTab)
                iTabPos = InStr(iDashPos + 1, sLine, vbTab)
                iTabPos2 = InStr(iTabPos + 1, sLine, vbTab)
                iTabPos3 = InStr(iTabPos2 + 1, sLine, vbTab)
                iTabPos4 = InStr(iTabPos3 + 1, sLine, vbTab)
                'feed number, 
                If iDashPos < 2 Or iTabPos < 2 Or iTabPos2 < 2 Or iTabPos3 < 2 Then
                    If iDashPos > 0 Then
                        iFeedPos = Val(sLine.Substring(0, iDashPos - 1))
                        If (iFeedPos > igFeedCount) And (iFeedPos <= igMaxNumberOfFeeds) Then
                            sgFeedURL(iFeedPos) = "Error"
                            igFeedUpdateFrequencyMins(iFeedPos) = 60
                            sgFeedTopic(iFeedPos) = "Error"
                            sgFeedName(iFeedPos) = "Error"
                        End If
                    End If
                    If bTabChecksOK = True Then
                        ' Yes hides further tab warnings, Cancel ends the program, and No warns
                        ' again at the next bad line.
                        iReply = MsgBox("Tab error in file " & sFile & "! at line: " & sLine & ". Line will be ignored. Hide this message next time? (click cancel to quit)", MsgBoxStyle.YesNoCancel)
                        If iReply = MsgBoxResult.Yes Then
                            bTabChecksOK = False
                        ElseIf iReply = MsgBoxResult.Cancel Then
                            End
                        End If
                    End If
                Else
                    iFeedPos = Val(sLine.Substring(0, iDashPos - 1))
                    ' iLoop holds the last accepted ID, so an ID that jumps ahead is renumbered to
                    ' the next one in sequence. For example, after feed 500, a line labelled 510
                    ' becomes 501, and a first line labelled 5 becomes 1.
                    If iFeedPos > igFeedCount AndAlso iFeedPos > iLoop + 1 Then iFeedPos = iLoop + 1
                    'If we've read in 500 feeds and the next feed is not #501...
                    If iFeedPos > igFeedCount Then
                        If iFeedPos > igMaxNumberOfFeeds Then
                            MsgBox("Error, cannot load all feeds, continuing with those with ID up to " & Format(igMaxNumberOfFeeds))
                            ' Loading stops here, and the feeds read so far stay in place.
                            Exit Sub
                        End If
                        igFeedCount = iFeedPos
                        ' Mid is 1-based and slices between tabs; for example,
                        ' "3<tab>u<tab>60<tab>news<tab>Bob" gives URL "u", 60 minutes, topic
                        ' "news" and name "Bob".
                        sgFeedURL(igFeedCount) = Mid(sLine, iDashPos + 1, iTabPos - iDashPos - 1)
                        igFeedUpdateFrequencyMins(igFeedCount) = Val(Mid(sLine, iTabPos + 1, iTabPos2 - iTabPos - 1))
                        sgFeedTopic(igFeedCount) = Mid(sLine, iTabPos2 + 1, iTabPos3 - iTabPos2 - 1)
                        ' Without a fifth tab, the rest of the line is the name and the country
                        ' stays empty.
                        If iTabPos4 <= 0 Then
                            sgFeedName(igFeedCount) = Mid(sLine, iTabPos3 + 1).Trim
                        Else
                            sgFeedName(igFeedCount) = Mid(sLine, iTabPos3 + 1, iTabPos4 - iTabPos3 - 1)
                            sgFeedCountry(igFeedCount) = Mid(sLine, iTabPos4 + 1).Trim
                        End If
                    Else
                        If Not bFeedpostWarningGiven Then
                            If MsgBox("Feed count error reading the file " & sFile & " at line: " & vbNewLine & sLine & vbNewLine & ". Quit now?", MsgBoxStyle.YesNoCancel, "LoadFeedDataFromRssindex") = MsgBoxResult.Yes Then
                                End
                            Else
                                bFeedpostWarningGiven = True
                            End If
                        End If
                    End If
                    iLoop = iFeedPos
                End If
            End If
            sLine = Reader.ReadLine()
        End While
        Reader.Close()
        FileClose(1)

        ' The per-feed check runs only when at least one xml file exists in "all items".
        If Dir(sgRSSDataFolder & sgActiveProject & "all items\*.xml") <> "" Then
            For iLoop = 1 To igFeedCount
                If File.Exists(sgRSSDataFolder & sgActiveProject & "all items\" & Format(iLoop) & ".xml") Then
                    igFeedIsNonEmpty(iLoop) = True
                Else
                    igFeedIsNonEmpty(iLoop) = False
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' The sorted index over sgFeedName is built on the first lookup only. Names or counts that
    ''' change afterwards are not reflected unless igFeedNameIndex is set back to Nothing.
    ''' </summary>
    Public Function i_GetIDForFeedName(ByRef sFeedName As String) As Integer

        If igFeedNameIndex Is Nothing Then Call MakeSearchIndexForStringList(sgFeedName, igFeedNameIndex, igFeedCount)
        Return i_FindStringPositionInIndexSortedArray(sFeedName, sgFeedName, igFeedNameIndex, 1, igFeedCount)

    End Function

    ''' <summary>
    ''' Rotates backups before rewriting: the old .bak becomes .bak1, and the current file becomes
    ''' .bak. The index is then rewritten in UTF-8 with ID, URL, minutes, topic and name only, so
    ''' countries are not saved.
    ''' </summary>
    Public Sub SaveFeedDataToFileAndBackup()
        Dim iLoop As Integer, sFile As String
        Dim Writer As StreamWriter

        sFile = sgRSSDataFolder & sgActiveProject & "rssindex.txt"
        If File.Exists(sFile & ".bak1") Then Kill(sFile & ".bak1")
        If File.Exists(sFile & ".bak") Then FileCopy(sFile & ".bak", sFile & ".bak1")
        If File.Exists(sFile & ".bak") Then Kill(sFile & ".bak")
        ' The index file must already exist, because FileCopy needs a source.
        FileCopy(sFile, sFile & ".bak")

        Writer = New StreamWriter(sFile, False, System.Text.Encoding.UTF8)
        For iLoop = 1 To igFeedCount
            ' Feeds with an empty URL are left out, so their IDs leave gaps. On the next load, the
            ' renumbering in LoadFeedDataFromRssindex moves later feeds down to close the gap; for
            ' example, saved IDs 1, 2, 4 reload as 1, 2, 3.
            If sgFeedURL(iLoop) <> "" Then 'does feed exist?
                Writer.WriteLine(Format(iLoop) & vbTab & _
                    sgFeedURL(iLoop) & vbTab & Format(igFeedUpdateFrequencyMins(iLoop)) _
                        & vbTab & sgFeedTopic(iLoop) & vbTab & sgFeedName(iLoop))
            End If
        Next
        Writer.Close()

    End Sub

    ''' <summary>
    ''' Turns the third dot into a space and the fourth into a colon, so "2020.03.15.14.30" becomes
    ''' "2020.03.15 14:30" and "2020.03.15.14" becomes "2020.03.15 14". With fewer dots, the text is
    ''' returned with only the changes made so far.
    ''' </summary>
    Public Function s_ConvertFilenameDateToDateAndTime(ByVal sDateFileName As String) As String
        Dim iPos As Integer

        Try
            iPos = sDateFileName.IndexOf(".")
            If iPos < 0 Then Return sDateFileName
            iPos = sDateFileName.IndexOf(".", iPos + 1)
            If iPos < 0 Then Return sDateFileName
            iPos = sDateFileName.IndexOf(".", iPos + 1)
            If iPos < 0 Then Return sDateFileName
            sDateFileName = sDateFileName.Substring(0, iPos) & " " & sDateFileName.Substring(iPos + 1)
            ' The search starts after the inserted space, which keeps the same position as the
            ' third dot it replaced.
            iPos = sDateFileName.IndexOf(".", iPos + 1)
            If iPos < 0 Then Return sDateFileName
            sDateFileName = sDateFileName.Substring(0, iPos) & ":" & sDateFileName.Substring(iPos + 1)
        Catch ex As Exception

        End Try

        Return sDateFileName

    End Function

    ''' <summary>
    ''' Shortens the display date to the unit in igDateType. Month keeps the text up to the second
    ''' dot, so "2020.03.15 14:30" gives "2020.03". Year keeps the text up to the first dot, giving
    ''' "2020". Day and minute keep the full text.
    ''' </summary>
    Public Function s_ConvertFilenameDateToAppropriateDateSegment(ByVal sDateFileName As String) As String
        sDateFileName = s_ConvertFilenameDateToDateAndTime(sDateFileName)
        Try
            'Assume year date
            Dim iPos As Integer = sDateFileName.IndexOf(".")
            If iPos < 0 Then Return sDateFileName
            Select Case igDateType
                Case igDateTypeMinute : Return sDateFileName
                Case igDateTypeDay : Return sDateFileName
                Case igDateTypeMonth
                    Dim iNextPos As Integer = sDateFileName.IndexOf(".", iPos + 1)
                    If iNextPos > 0 Then Return sDateFileName.Substring(0, iNextPos)
                    Return sDateFileName
                Case igDateTypeYear
                    Return sDateFileName.Substring(0, iPos)
                Case Else
                    Return sDateFileName
            End Select
        Catch ex As Exception
        End Try

        Return sDateFileName

    End Function

    ''' <summary>
    ''' Reads up to five dot-separated numbers: year, month, day, hour, minute. Missing month and
    ''' day default to 1 and missing time parts to 0, so "2020.03" gives 1 March 2020. Any invalid
    ''' part makes the Date constructor throw, and the current time is returned instead.
    ''' </summary>
    Public Function d_ConvertFilenameDateToDate(ByVal sDateFileName As String) As Date
        Dim iPos1, iPos2, iPos3, iPos4, iPos5 As Integer
        Dim iYear, iMonth, iDay, iHour, iMinute As Integer


        Try
            iPos1 = sDateFileName.IndexOf(".")
            If iPos1 < 0 Then
                iYear = CInt(Val(sDateFileName))
                Return New Date(iYear, 1, 1)
            End If

            iYear = CInt(Val(sDateFileName.Substring(0, iPos1)))
            iPos2 = sDateFileName.IndexOf(".", iPos1 + 1)
            If iPos2 < 0 Then
                iMonth = CInt(Val(sDateFileName.Substring(iPos1 + 1)))
                Return New Date(iYear, iMonth, 1)
            End If

            ' The slice includes the trailing dot, but Val reads "03." as 3, so that dot has no
            ' effect.
            iMonth = CInt(Val(sDateFileName.Substring(iPos1 + 1, iPos2 - iPos1)))
            iPos3 = sDateFileName.IndexOf(".", iPos2 + 1)
            If iPos3 < 0 Then
                iDay = CInt(Val(sDateFileName.Substring(iPos2 + 1)))
                Return New Date(iYear, iMonth, iDay)
            End If

            iDay = CInt(Val(sDateFileName.Substring(iPos2 + 1, iPos3 - iPos2)))
            iPos4 = sDateFileName.IndexOf(".", iPos3 + 1)
            If iPos4 < 0 Then
                iHour = CInt(Val(sDateFileName.Substring(iPos3 + 1)))
                Return New Date(iYear, iMonth, iDay, iHour, 0, 0)
            End If

            iHour = CInt(Val(sDateFileName.Substring(iPos3 + 1, iPos4 - iPos3)))
            iPos5 = sDateFileName.IndexOf(".", iPos4 + 1)
            If iPos5 < 0 Then
                iMinute = CInt(Val(sDateFileName.Substring(iPos4 + 1)))
                Return New Date(iYear, iMonth, iDay, iHour, iMinute, 0)
            End If

            iMinute = CInt(Val(sDateFileName.Substring(iPos4 + 1, iPos5 - iPos4)))
            Return New Date(iYear, iMonth, iDay, iHour, iMinute, 0)

        Catch ex As Exception
        End Try
        'We have an error, so we have to bust out and return Now
        Return Now

    End Function


    ''' <summary>
    ''' Treats the last dot-separated part as a file extension and ignores it. So "2020.03.15.xml"
    ''' gives 15 March 2020 and "2020.xml" gives 1 January 2020, while a name with no dot is read as
    ''' a year alone. Errors return the current time.
    ''' </summary>
    Public Function d_ConvertFilenameWithXmlDateToDate(ByVal sDateFileName As String) As Date
        Dim iPos1, iPos2, iPos3, iPos4, iPos5 As Integer
        Dim iYear, iMonth, iDay, iHour, iMinute As Integer


        Try
            iPos1 = sDateFileName.IndexOf(".")
            If iPos1 < 0 Then
                iYear = CInt(Val(sDateFileName))
                Return New Date(iYear, 1, 1)
            End If

            iYear = CInt(Val(sDateFileName.Substring(0, iPos1)))
            iPos2 = sDateFileName.IndexOf(".", iPos1 + 1)
            If iPos2 < 0 Then
                Return New Date(iYear, 1, 1)
            End If

            iMonth = CInt(Val(sDateFileName.Substring(iPos1 + 1, iPos2 - iPos1)))
            iPos3 = sDateFileName.IndexOf(".", iPos2 + 1)
            If iPos3 < 0 Then
                Return New Date(iYear, iMonth, 1)
            End If

            iDay = CInt(Val(sDateFileName.Substring(iPos2 + 1, iPos3 - iPos2)))
            iPos4 = sDateFileName.IndexOf(".", iPos3 + 1)
            If iPos4 < 0 Then
                Return New Date(iYear, iMonth, iDay)
            End If

            iHour = CInt(Val(sDateFileName.Substring(iPos3 + 1, iPos4 - iPos3)))
            iPos5 = sDateFileName.IndexOf(".", iPos4 + 1)
            If iPos5 < 0 Then
                Return New Date(iYear, iMonth, iDay, iHour, 0, 0)
            End If

            iMinute = CInt(Val(sDateFileName.Substring(iPos4 + 1, iPos5 - iPos4)))
            Return New Date(iYear, iMonth, iDay, iHour, iMinute, 0)

        Catch ex As Exception
        End Try
        'We have an error, so we have to bust out and return Now
        Return Now

    End Function


    ''' <summary>
    ''' Collects three comma-separated ending lists through input boxes with defaults, plus a choice
    ''' for unmatched names. A reply of 1 gives MALE, 2 gives FEMALE, and anything else, including a
    ''' cancelled box, gives NOGENDER.
    ''' </summary>
    Public Sub InitialiseNameEndings(ByRef sFemaleNameEndings As String, ByRef sMaleNameEndings As String, ByRef sNeutralNameEndings As String, ByRef iUnmatchedChoice As Integer)

        sFemaleNameEndings = InputBox("Enter a list of female name endings, separated by commas", "Enter nothing to ignore this step", "a,e,i,o,u,farheen,poonam,tejal")
        sMaleNameEndings = InputBox("Enter a list of male name endings, separated by commas", "Enter nothing to ignore this step", "b,c,d,f,g,h,j,k,l,m,n,p,q,r,s,t,v,w,x,z,bhai,biju,binu,hari,ravi,vishnu")
        sNeutralNameEndings = InputBox("Enter a list of neutral name endings, separated by commas", "Enter nothing to ignore this step", "ananya,ambika,ambica,ah,az,deep,ender,inder,indra,irshad,jeet,jit,kausar,kirian,krishna,nalini,neet,pal,preet,prit,shiva,sonu")
        Select Case Val(InputBox("How should unmatched names be classified?" & vbNewLine & "1: Male" & vbNewLine & "2: Female" & vbNewLine & "3: Unknown", "", "3"))
            Case 1 : iUnmatchedChoice = MALE
            Case 2 : iUnmatchedChoice = FEMALE
            Case Else : iUnmatchedChoice = NOGENDER
        End Select

    End Sub


    ''' <summary>
    ''' Merges the three comma lists into 1-based ending and gender arrays. Spaces are removed and
    ''' empty entries dropped, then everything is sorted by length, longest first. The longest-first
    ''' order lets the matcher try specific endings before single letters; for example, "ravi"
    ''' (male) is tested before "i" (female).
    ''' </summary>
    Public Sub OrganiseGenderNameEndings(ByRef sMaleList As String, ByRef sFemaleList As String, ByRef sNeutralList As String, ByRef sNameEnding() As String, ByRef iNameEndingGender() As Integer, ByRef iNameEndingCount As Integer)
        Dim sMale() As String, sFemale() As String, sNeutral() As String
        Dim sTempNames() As String, iTempGender() As Integer, iDestOrder() As Integer, iNameLength() As Integer
        Dim iTempNameLoop, iLoop As Integer

        sMale = sMaleList.Split(",")
        sFemale = sFemaleList.Split(",")
        sNeutral = sNeutralList.Split(",")

        'How many names are there?
        iTempNameLoop = UBound(sMale) + UBound(sFemale) + UBound(sNeutral) + 4

        ' Each UBound is one less than its list's entry count, so adding 4 covers all entries plus
        ' the unused slot 0.
        ReDim sTempNames(iTempNameLoop)
        ReDim iTempGender(iTempNameLoop)
        ReDim iDestOrder(iTempNameLoop)
        ReDim iNameLength(iTempNameLoop)
        iTempNameLoop = 0

        For iLoop = 0 To UBound(sFemale)
            If sFemale(iLoop).IndexOf(" ") >= 0 Then sFemale(iLoop) = sFemale(iLoop).Replace(" ", "")
            If sFemale(iLoop) <> "" Then
                iTempNameLoop = iTempNameLoop + 1
                sTempNames(iTempNameLoop) = sFemale(iLoop)
                iTempGender(iTempNameLoop) = FEMALE
                ' iDestOrder starts as the identity order and is permuted by the length sort; the
                ' final arrays are then read through it.
                iDestOrder(iTempNameLoop) = iTempNameLoop
                iNameLength(iTempNameLoop) = sTempNames(iTempNameLoop).Length
            End If
        Next iLoop
        For iLoop = 0 To UBound(sMale)
            If sMale(iLoop).IndexOf(" ") >= 0 Then sMale(iLoop) = sMale(iLoop).Replace(" ", "")
            If sMale(iLoop) <> "" Then
                iTempNameLoop = iTempNameLoop + 1
                sTempNames(iTempNameLoop) = sMale(iLoop)
                iTempGender(iTempNameLoop) = MALE
                iDestOrder(iTempNameLoop) = iTempNameLoop
                iNameLength(iTempNameLoop) = sTempNames(iTempNameLoop).Length
            End If
        Next
        For iLoop = 0 To UBound(sNeutral)
            If sNeutral(iLoop).IndexOf(" ") >= 0 Then sNeutral(iLoop) = sNeutral(iLoop).Replace(" ", "")
            If sNeutral(iLoop) <> "" Then
                iTempNameLoop = iTempNameLoop + 1
                sTempNames(iTempNameLoop) = sNeutral(iLoop)
                iTempGender(iTempNameLoop) = NOGENDER
                iDestOrder(iTempNameLoop) = iTempNameLoop
                iNameLength(iTempNameLoop) = sTempNames(iTempNameLoop).Length
            End If
        Next

        'Sort in descending order of name length
        QuickSortNumbersDescendingViaIndex(iNameLength, iDestOrder, 1, iTempNameLoop)

        'Now create the sorted sNameEnding in order
        ReDim sNameEnding(iTempNameLoop)
        ReDim iNameEndingGender(iTempNameLoop)
        iNameEndingCount = iTempNameLoop
        ' Copies the entries in sorted order, so index 1 holds the longest ending.
        For iLoop = 1 To iTempNameLoop
            sNameEnding(iLoop) = sTempNames(iDestOrder(iLoop))
            iNameEndingGender(iLoop) = iTempGender(iDestOrder(iLoop))
        Next

    End Sub

    ''' <summary>
    ''' Returns the gender of the first ending, in array order, that the lowercased name ends with;
    ''' with OrganiseGenderNameEndings this is the longest matching ending. Names shorter than 2
    ''' characters, or with a dot at position 1 or 2 as in initials like "j.smith", get
    ''' iUnmatchedChoice. The endings are not lowercased here, so they must already be lowercase to
    ''' match.
    ''' </summary>
    Public Function i_InferGenderFromNameEndings(ByVal sFirstName As String, ByRef sNameEnding() As String, ByRef iNameEndingGender() As Integer, ByVal iNameEndingCount As Integer, ByVal iUnmatchedChoice As Integer) As Integer
        Dim iLoop, iPos As Integer

        If sFirstName Is Nothing OrElse sFirstName.Length < 2 Then Return iUnmatchedChoice
        iPos = sFirstName.IndexOf(".")
        If iPos = 1 Or iPos = 2 Then Return iUnmatchedChoice
        sFirstName = sFirstName.ToLower
        For iLoop = 1 To iNameEndingCount
            ' LastIndexOf plus the position test is an ends-with check. For "ravi" and the ending
            ' "i", LastIndexOf gives 3, which equals 4 - 1, so it matches.
            iPos = sFirstName.LastIndexOf(sNameEnding(iLoop))
            If iPos >= 0 Then
                If iPos = sFirstName.Length - sNameEnding(iLoop).Length Then
                    Return iNameEndingGender(iLoop)
                End If
            End If
        Next iLoop
        Return iUnmatchedChoice

    End Function

    ''' <summary>
    ''' Only the three basic codes are named. NONBINARY and the combined codes all give "Code not
    ''' recognised".
    ''' </summary>
    Public Function s_GenderCode(ByVal iGenderCode As Integer) As String

        Select Case iGenderCode
            Case FEMALE : Return "Female"
            Case MALE : Return "Male"
            Case NOGENDER : Return "Unknown"
            Case Else : Return "Code not recognised"
        End Select

    End Function

    ''' <summary>
    ''' M, F and U match the prefixes that the individual-file classifiers write.
    ''' </summary>
    Public Function s_GenderCodeShort(ByVal iGenderCode As Integer) As String

        Select Case iGenderCode
            Case FEMALE : Return "F"
            Case MALE : Return "M"
            Case NONBINARY : Return "N"
            Case NOGENDER : Return "U"
            Case Else : Return "Code not recognised"
        End Select

    End Function

End Module
