''' <summary>
''' Replaces social-media usernames and bare IDs in tab-separated text files with pseudonyms made of
''' a gender label and a number. One name table is kept across all calls on an instance. Names are
''' stored in sgUsername and searched through the less/more pointer arrays by
''' Trie.i_GetTriePositionForString. A name seen for the first time has its gender inferred once
''' from the male and female name lists and stored in igUsernameGender at the same index, so later
''' rows and files map that name to the same pseudonym. The _Folder methods loop over matching files
''' and call per-file wrappers, which write output to a temp file and swap it in for the input,
''' optionally keeping a backup; SaveUsernameIndex or SaveBareIdIndex then writes the
''' name-to-pseudonym key from the same table.
''' </summary>
Public Class Anonymiser

    ''' <summary>
    ''' Names in the table; a name's index here is also its pseudonym number and its index into the
    ''' pointer and gender arrays.
    ''' </summary>
    Private sgUsername() As String
    ''' <summary>
    ''' Child links used by Trie.i_GetTriePositionForString to search sgUsername; all four parallel
    ''' arrays are always resized together so an index stays valid in each.
    ''' </summary>
    Private igUsernameLessPtr() As Integer
    Private igUsernameMorePtr() As Integer
    ''' <summary>
    ''' Number of stored names; a lookup result equal to this value is treated as a name just added,
    ''' which is when gender gets inferred.
    ''' </summary>
    Private igUsernameCount As Integer
    ''' <summary>
    ''' Upper bound of the four arrays; doubled whenever igUsernameCount reaches it, checked before
    ''' each lookup.
    ''' </summary>
    Private igUsernameMax As Integer
    ''' <summary>
    ''' Gender code per name index, written only on the name's first sighting and reused for every
    ''' later occurrence.
    ''' </summary>
    Private igUsernameGender() As Integer

    ''' <summary>
    ''' ReDim takes an upper bound, so each array gets iUsernameInitialMax + 1 slots (0 to 100000 by
    ''' default); a small value only makes doubling happen sooner.
    ''' </summary>
    Public Sub New(Optional ByVal iUsernameInitialMax As Integer = 100000)

        igUsernameMax = iUsernameInitialMax
        ReDim sgUsername(igUsernameMax)
        ReDim igUsernameLessPtr(igUsernameMax)
        ReDim igUsernameMorePtr(igUsernameMax)
        ReDim igUsernameGender(igUsernameMax)

    End Sub

    ''' <summary>
    ''' Rewrites every file in sFolder matching sFilenamePattern in place; all files share this
    ''' instance's table, so an ID gets the same pseudonym in every file.
    ''' </summary>
    Public Sub AnonymiseBareIDsRemovingStringInEntireFileColAndSecondCol_Folder(ByRef sFolder As String, ByRef sFilenamePattern As String, ByVal bSkipFirstLine As Boolean, ByRef sRemoveText As String, ByVal iCol As Integer, ByVal iColDuplicate As Integer, ByVal bSaveOriginals As Boolean, ByRef frmForm As System.Windows.Forms.Form)
        ' sFilenamePattern can be like "*.txt" or "sg*.csv"
        ' remove string before anonymising and copy to second column, skipping first line
        Dim sFiles() As String = IO.Directory.GetFiles(sFolder, sFilenamePattern)
        Dim f As Integer
        ' An empty match list gives UBound -1, so the loop does not run; the title shows the
        ' zero-based file index, e.g. 0/3, 1/3, 2/3 for three files.
        For f = 0 To UBound(sFiles)
            If frmForm IsNot Nothing Then
                frmForm.Text = CStr(f) & "/" & CStr(UBound(sFiles) + 1) & " IDs"
                ' DoEvents lets the form repaint its new title and stay responsive between files.
                System.Windows.Forms.Application.DoEvents()
            End If
            AnonymiseBareIDsRemovingStringInEntireFileColAndSecondCol(sFiles(f), bSkipFirstLine, sRemoveText, iCol, iColDuplicate, bSaveOriginals)
        Next f
    End Sub

    ''' <summary>
    ''' Writes the anonymised result to sInFile &amp; "temp" (e.g. data.txt gives data.txttemp),
    ''' then puts that output under the input's name.
    ''' </summary>
    Public Sub AnonymiseBareIDsRemovingStringInEntireFileColAndSecondCol(ByRef sInFile As String, ByVal bSkipFirstLine As Boolean, ByRef sRemoveText As String, ByVal iCol As Integer, ByVal iColDuplicate As Integer, ByVal bSaveOriginals As Boolean)
        ' _temp is always saved, _original is saved iff bSaveOriginals
        Dim sTempFile As String = sInFile & "temp"
        AnonymiseBareIDsRemovingStringInEntireFileColAndSecondCol(sInFile, bSkipFirstLine, sRemoveText, iCol, iColDuplicate, sTempFile)
        ' The backup name is worked out even when no backup is kept.
        Dim sOriginalFileName As String = s_GetNextFreeNumberedFilename(sInFile & "_original.bak")
        ' The input must be moved away or deleted before the temp file takes its name, since the
        ' final Move fails when the destination exists.
        If bSaveOriginals Then
            IO.File.Move(sInFile, sOriginalFileName)
        Else
            IO.File.Delete(sInFile)
        End If
        System.Windows.Forms.Application.DoEvents()
        ' IO.File.Move won't overwrite an existing file
        IO.File.Move(sTempFile, sInFile)
    End Sub

    ''' <summary>
    ''' Replaces the ID in column iCol with its pseudonym and copies the same value into
    ''' iColDuplicate; with bSkipFirstLine the header passes through unchanged.
    ''' </summary>
    Public Sub AnonymiseBareIDsRemovingStringInEntireFileColAndSecondCol(ByRef sInFile As String, ByVal bSkipFirstLine As Boolean, ByRef sRemoveText As String, ByVal iCol As Integer, ByVal iColDuplicate As Integer, ByRef sOutFile As String)
        Dim sMaleFile As String = sgGenderFolder & "Male Names.txt"
        Dim sFemaleFile As String = sgGenderFolder & "Female Names.txt"

        Dim srInFile As System.IO.StreamReader
        Dim output As System.IO.StreamWriter
        Dim sLine As String
        Dim asFields() As String
        Dim sUsername As String
        Dim iMaxCol As Integer, iUsernameNumber As Integer
        ' Both columns must exist, so a row needs more than iMaxCol fields; e.g. iCol 2 and
        ' iColDuplicate 5 need at least 6 fields.
        iMaxCol = Math.Max(iCol, iColDuplicate)
        srInFile = New System.IO.StreamReader(sInFile)
        output = New System.IO.StreamWriter(sOutFile)
        ' Finally closes both streams even if a row throws, so the output is flushed and neither
        ' file is left open.
        Try
            sLine = srInFile.ReadLine()
            If sLine IsNot Nothing Then
                ' Checked only once a first line exists, so an empty input gives an empty output.
                If bSkipFirstLine Then
                    output.WriteLine(sLine)
                    sLine = srInFile.ReadLine()
                End If
            End If
            Do While sLine IsNot Nothing
                asFields = sLine.Split(ControlChars.Tab)
                ' Short rows are not written at all, so they are missing from the output file.
                If UBound(asFields) < iMaxCol Then
                    ' bad data
                Else
                    ' Grown before the lookup so a newly added name has a slot; e.g. with max
                    ' 100000, a lookup at count 100000 first doubles max to 200000.
                    If igUsernameCount = igUsernameMax Then
                        igUsernameMax = igUsernameMax * 2
                        ReDim Preserve sgUsername(igUsernameMax)
                        ReDim Preserve igUsernameLessPtr(igUsernameMax)
                        ReDim Preserve igUsernameMorePtr(igUsernameMax)
                        ReDim Preserve igUsernameGender(igUsernameMax)
                    End If
                    ' sRemoveText is removed wherever it occurs in the field, not only as a
                    ' prefix.
                    sUsername = asFields(iCol).Replace(sRemoveText, "")
                    ' Removing this URL prefix makes a channel URL and the bare handle after the @
                    ' look up the same table entry.
                    If sUsername.IndexOf("http://www.youtube.com/@") >= 0 Then
                        sUsername = sUsername.Replace("http://www.youtube.com/@", "")
                    End If

                    ' The returned index identifies the name in the shared table; the next line
                    ' treats an index equal to igUsernameCount as a name added by this call.
                    iUsernameNumber = Trie.i_GetTriePositionForString(sUsername, sgUsername, igUsernameLessPtr, igUsernameMorePtr, igUsernameCount, False)
                    If iUsernameNumber = igUsernameCount Then ' need to infer gender
                        ' Gender is inferred once per distinct name, from the cleaned ID, and
                        ' later rows reuse the stored code.
                        igUsernameGender(iUsernameNumber) = i_InferGenderFromName(sUsername, sMaleFile, sFemaleFile)
                    End If
                    ' The field becomes @, the gender label and the index, e.g. index 17 gives @,
                    ' that label, then 17.
                    asFields(iCol) = "@" & s_GenderedUsernameAndNumber(iUsernameNumber)
                    ' When iColDuplicate equals iCol this just rewrites the same field.
                    asFields(iColDuplicate) = asFields(iCol)
                    ' SaveArrayToFile writes the edited fields of this row to the output stream.
                    SaveArrayToFile(asFields, output)
                End If
                sLine = srInFile.ReadLine
            Loop
        Finally
            srInFile.Close()
            output.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Same temp-file swap as the other wrappers, around the single-column bare ID anonymiser.
    ''' </summary>
    Public Sub AnonymiseBareIDsInEntireFileCol(ByRef sInFile As String, ByVal bSkipFirstLine As Boolean, ByVal iCol As Integer, ByVal bSaveOriginals As Boolean)
        ' _temp is always saved, _original is saved iff bSaveOriginals
        Dim sTempFile As String = sInFile & "temp"
        AnonymiseBareIDsInEntireFileCol(sInFile, bSkipFirstLine, iCol, sTempFile)
        Dim sOriginalFileName As String = s_GetNextFreeNumberedFilename(sInFile & "_original.bak")
        If bSaveOriginals Then
            IO.File.Move(sInFile, sOriginalFileName)
        Else
            IO.File.Delete(sInFile)
        End If
        System.Windows.Forms.Application.DoEvents()
        ' IO.File.Move won't overwrite an existing file
        IO.File.Move(sTempFile, sInFile)
    End Sub

    ''' <summary>
    ''' Like the remove-text version, but the ID is looked up exactly as found, with no text or URL
    ''' stripping, and only column iCol changes.
    ''' </summary>
    Public Sub AnonymiseBareIDsInEntireFileCol(ByRef sInFile As String, ByVal bSkipFirstLine As Boolean, ByVal iCol As Integer, ByRef sOutFile As String)
        Dim sMaleFile As String = sgGenderFolder & "Male Names.txt"
        Dim sFemaleFile As String = sgGenderFolder & "Female Names.txt"

        Dim srInFile As System.IO.StreamReader
        Dim output As System.IO.StreamWriter
        Dim sLine As String
        Dim asFields() As String
        Dim iUserNumber As Integer
        srInFile = New System.IO.StreamReader(sInFile)
        output = New System.IO.StreamWriter(sOutFile)
        sLine = srInFile.ReadLine()
        If sLine IsNot Nothing Then
            If bSkipFirstLine Then
                output.WriteLine(sLine)
                sLine = srInFile.ReadLine()
            End If
        End If
        Do While sLine IsNot Nothing
            asFields = sLine.Split(ControlChars.Tab)
            ' Rows whose fields do not reach column iCol are dropped from the output.
            If UBound(asFields) < iCol Then
                ' bad data
            Else
                If igUsernameCount = igUsernameMax Then
                    igUsernameMax = igUsernameMax * 2
                    ReDim Preserve sgUsername(igUsernameMax)
                    ReDim Preserve igUsernameLessPtr(igUsernameMax)
                    ReDim Preserve igUsernameMorePtr(igUsernameMax)
                    ReDim Preserve igUsernameGender(igUsernameMax)
                End If

                iUserNumber = Trie.i_GetTriePositionForString(asFields(iCol), sgUsername, igUsernameLessPtr, igUsernameMorePtr, igUsernameCount, False)
                If iUserNumber = igUsernameCount Then ' need to infer gender
                    igUsernameGender(iUserNumber) = i_InferGenderFromName(asFields(iCol), sMaleFile, sFemaleFile)
                End If
                ' Builds the same @label-plus-number string as s_GenderedUsernameAndNumber, so
                ' pseudonyms match those from the other methods.
                asFields(iCol) = "@" & s_GenderedUsername(igUsernameGender(iUserNumber)) & iUserNumber
                SaveArrayToFile(asFields, output)
            End If
            sLine = srInFile.ReadLine
        Loop
        srInFile.Close()
        output.Close()
    End Sub

    Public Sub SaveUsernameIndex(ByRef sSaveFile As String)
        Dim fsOut As IO.StreamWriter
        Dim iUser As Integer

        fsOut = New IO.StreamWriter(sSaveFile)
        fsOut.WriteLine("Username" & ControlChars.Tab & "Anonymised" & ControlChars.Tab & "Gender")
        ' Covers indices 1 to igUsernameCount, matching the pseudonym numbers written into the
        ' files.
        For iUser = 1 To igUsernameCount
            fsOut.WriteLine("@" & sgUsername(iUser) & ControlChars.Tab & "@" & s_GenderedUsernameAndNumber(iUser) & ControlChars.Tab & igUsernameGender(iUser))
        Next iUser
        fsOut.Close()
    End Sub

    ''' <summary>
    ''' Recomputes each stored name's gender and writes one code per line, with no header, in index
    ''' order; the lines only match a user list kept in that same order.
    ''' </summary>
    Public Sub SaveGenderInfoFailNotSameOrder(ByRef sSaveFile As String)
        ' only works if the users are in the same order as when anonymised

        Dim sMaleFile As String = sgGenderFolder & "Male Names.txt"
        Dim sFemaleFile As String = sgGenderFolder & "Female Names.txt"

        ' Fetches the name lists if either is missing; if they are still absent, the method
        ' returns without creating the output file.
        If Not IO.File.Exists(sMaleFile) OrElse Not IO.File.Exists(sFemaleFile) Then
            DownloadSentimentAndGenderAndVocabularyFolders(sMaleFile, sFemaleFile)
        End If
        If Not IO.File.Exists(sMaleFile) OrElse Not IO.File.Exists(sFemaleFile) Then Exit Sub
        Dim fsOut As IO.StreamWriter
        Dim iUser As Integer
        Dim sName As String

        fsOut = New IO.StreamWriter(sSaveFile)
        For iUser = 1 To igUsernameCount
            ' If s_TextAfterCharacter gives an empty string, the whole stored name is used
            ' instead.
            sName = s_TextAfterCharacter(sgUsername(iUser), "@")
            If sName = "" Then sName = sgUsername(iUser)
            ' Gender is inferred again here rather than read from igUsernameGender.
            fsOut.WriteLine(i_InferGenderFromName(sName, sMaleFile, sFemaleFile))
        Next iUser

        fsOut.Close()
    End Sub

    ''' <summary>
    ''' Writes the same three-column key as SaveUsernameIndex, from the same table.
    ''' </summary>
    Public Sub SaveBareIdIndex(ByRef sSaveFile As String)
        Dim fsOut As IO.StreamWriter
        Dim iUser As Integer

        fsOut = New IO.StreamWriter(sSaveFile)
        fsOut.WriteLine("Username" & ControlChars.Tab & "Anonymised" & ControlChars.Tab & "Gender")
        For iUser = 1 To igUsernameCount
            fsOut.WriteLine("@" & sgUsername(iUser) & ControlChars.Tab & "@" & s_GenderedUsernameAndNumber(iUser) & ControlChars.Tab & igUsernameGender(iUser))
        Next iUser
        fsOut.Close()
    End Sub

    ''' <summary>
    ''' Runs the single-column username anonymiser over each matching file; an iOptionalCol2 below 0
    ''' means no copy column.
    ''' </summary>
    Public Sub AnonymiseUsernamesInFileCol_Folder(ByRef sFolder As String, ByRef sFilenamePattern As String, ByVal bSkipFirstLine As Boolean, ByVal iCol As Integer, ByVal iOptionalCol2 As Integer, ByVal bSaveOriginals As Boolean, ByRef frmForm As System.Windows.Forms.Form)
        ' sFilenamePattern can be like "*.txt" or "sg*.csv"
        ' file must be UTF encoded without BOM - use AnonymiseUnicodeCodedTwitterDirectoryNoBOM
        Dim sFiles() As String = IO.Directory.GetFiles(sFolder, sFilenamePattern)
        Dim f As Integer
        For f = 0 To UBound(sFiles)
            If frmForm IsNot Nothing Then
                frmForm.Text = CStr(f) & "/" & CStr(UBound(sFiles) + 1) & " usernames"
                System.Windows.Forms.Application.DoEvents()
            End If
            AnonymiseUsernamesInFileCol(sFiles(f), bSkipFirstLine, iCol, iOptionalCol2, bSaveOriginals)
        Next f
    End Sub

    ''' <summary>
    ''' Same temp-file swap as the other wrappers, around the whole-field username anonymiser.
    ''' </summary>
    Public Sub AnonymiseUsernamesInFileCol(ByRef sInFile As String, ByVal bSkipFirstLine As Boolean, ByVal iCol As Integer, ByVal iOptionalCol2 As Integer, ByVal bSaveOriginals As Boolean)
        ' _temp is always saved, _original is saved iff bSaveOriginals

        Dim sTempFile As String = sInFile & "temp"
        AnonymiseUsernamesInFileCol(sInFile, bSkipFirstLine, iCol, iOptionalCol2, sTempFile)
        Dim sOriginalFileName As String = s_GetNextFreeNumberedFilename(sInFile & "_original.bak")
        If bSaveOriginals Then
            IO.File.Move(sInFile, sOriginalFileName)
        Else
            IO.File.Delete(sInFile)
        End If
        System.Windows.Forms.Application.DoEvents()
        ' IO.File.Move won't overwrite an existing file
        IO.File.Move(sTempFile, sInFile)
    End Sub

    ''' <summary>
    ''' Replaces column iCol entirely with the pseudonym of its whole content and copies it into
    ''' iOptionalCol2 when that is 0 or more.
    ''' </summary>
    Public Sub AnonymiseUsernamesInFileCol(ByRef sInFile As String, ByVal bSkipFirstLine As Boolean, ByVal iCol As Integer, ByVal iOptionalCol2 As Integer, ByRef sOutFile As String)
        Dim srInFile As System.IO.StreamReader
        Dim output As System.IO.StreamWriter
        Dim sLine As String
        Dim asFields() As String
        Dim iMaxCol As Integer
        ' A negative iOptionalCol2 does not raise the required width; e.g. iCol 3 with -1 needs
        ' just 4 fields.
        iMaxCol = Math.Max(iCol, iOptionalCol2)
        srInFile = New System.IO.StreamReader(sInFile)
        output = New System.IO.StreamWriter(sOutFile)
        sLine = srInFile.ReadLine()
        If sLine IsNot Nothing Then
            If bSkipFirstLine Then
                output.WriteLine(sLine)
                sLine = srInFile.ReadLine()
            End If
        End If
        Do While sLine IsNot Nothing
            asFields = sLine.Split(ControlChars.Tab)
            ' Rows too short for either column are dropped from the output.
            If UBound(asFields) < iMaxCol Then
                ' bad data
            Else
                ' The field is passed ByRef, so the array holds the pseudonym before the copy and
                ' the write.
                AnonymiseUsernameInEntireText(asFields(iCol))
                If iOptionalCol2 >= 0 Then
                    asFields(iOptionalCol2) = asFields(iCol)
                End If
                SaveArrayToFile(asFields, output)
            End If
            sLine = srInFile.ReadLine
        Loop
        srInFile.Close()
        output.Close()
    End Sub

    ''' <summary>
    ''' Runs the mention anonymiser on free-text column iCol of each matching file.
    ''' </summary>
    Public Sub AnonymiseUsernamesInFileColText_Folder(ByRef sFolder As String, ByRef sFilenamePattern As String, ByVal bSkipFirstLine As Boolean, ByVal iCol As Integer, ByVal bSaveOriginals As Boolean, ByRef frmForm As System.Windows.Forms.Form)
        ' sFilenamePattern can be like "*.txt" or "sg*.csv"
        ' file must be UTF encoded without BOM - use AnonymiseUnicodeCodedTwitterDirectoryNoBOM
        Dim sFiles() As String = IO.Directory.GetFiles(sFolder, sFilenamePattern)
        Dim f As Integer
        For f = 0 To UBound(sFiles)
            If frmForm IsNot Nothing Then
                frmForm.Text = CStr(f) & "/" & CStr(UBound(sFiles) + 1) & " usernames"
                System.Windows.Forms.Application.DoEvents()
            End If
            AnonymiseUsernamesInFileColText(sFiles(f), bSkipFirstLine, iCol, bSaveOriginals)
        Next f
    End Sub

    ''' <summary>
    ''' Same temp-file swap as the other wrappers, around the in-column mention anonymiser.
    ''' </summary>
    Public Sub AnonymiseUsernamesInFileColText(ByRef sInFile As String, ByVal bSkipFirstLine As Boolean, ByVal iCol As Integer, ByVal bSaveOriginals As Boolean)
        ' _temp is always saved, _original is saved iff bSaveOriginals
        Dim sTempFile As String = sInFile & "temp"
        AnonymiseUsernamesInFileColText(sInFile, bSkipFirstLine, iCol, sTempFile)
        Dim sOriginalFileName As String = s_GetNextFreeNumberedFilename(sInFile & "_original.bak")
        If bSaveOriginals Then
            IO.File.Move(sInFile, sOriginalFileName)
        Else
            IO.File.Delete(sInFile)
        End If
        System.Windows.Forms.Application.DoEvents()
        ' IO.File.Move won't overwrite an existing file
        IO.File.Move(sTempFile, sInFile)
    End Sub

    Public Sub AnonymiseUsernamesInFileColText(ByRef sInFile As String, ByVal bSkipFirstLine As Boolean, ByVal iCol As Integer, ByRef sOutFile As String)
        Dim srInFile As System.IO.StreamReader
        Dim output As System.IO.StreamWriter
        Dim sLine As String
        Dim asFields() As String
        srInFile = New System.IO.StreamReader(sInFile)
        output = New System.IO.StreamWriter(sOutFile)
        sLine = srInFile.ReadLine()
        If sLine IsNot Nothing Then
            If bSkipFirstLine Then
                output.WriteLine(sLine)
                sLine = srInFile.ReadLine()
            End If
        End If
        Do While sLine IsNot Nothing
            asFields = sLine.Split(ControlChars.Tab)
            ' Rows that do not reach column iCol are dropped from the output.
            If UBound(asFields) < iCol Then
                ' bad data
            Else
                ' Passed ByRef, so the edited text replaces the field in the array.
                AnonymiseUsernamesInText(asFields(iCol))
                SaveArrayToFile(asFields, output)
            End If
            sLine = srInFile.ReadLine
        Loop
        srInFile.Close()
        output.Close()
    End Sub

    ''' <summary>
    ''' Runs the whole-line mention anonymiser on each matching file.
    ''' </summary>
    Public Sub AnonymiseUsernamesInFile_Folder(ByRef sFolder As String, ByRef sFilenamePattern As String, ByVal bSkipFirstLine As Boolean, ByVal bSaveOriginals As Boolean, ByRef frmForm As System.Windows.Forms.Form)
        ' sFilenamePattern can be like "*.txt" or "sg*.csv"
        ' file must be UTF encoded without BOM - use AnonymiseUnicodeCodedTwitterDirectoryNoBOM
        Dim sFiles() As String = IO.Directory.GetFiles(sFolder, sFilenamePattern)
        Dim f As Integer
        For f = 0 To UBound(sFiles)
            If frmForm IsNot Nothing Then
                frmForm.Text = CStr(f) & "/" & CStr(UBound(sFiles) + 1) & " usernames"
                System.Windows.Forms.Application.DoEvents()
            End If
            AnonymiseUsernamesInFile(sFiles(f), bSkipFirstLine, bSaveOriginals)
        Next f
    End Sub

    ''' <summary>
    ''' Same temp-file swap as the other wrappers, around the whole-line mention anonymiser.
    ''' </summary>
    Public Sub AnonymiseUsernamesInFile(ByRef sInFile As String, ByVal bSkipFirstLine As Boolean, ByVal bSaveOriginals As Boolean)
        ' _temp is always saved, _original is saved iff bSaveOriginals
        Dim sTempFile As String = sInFile & "temp"
        AnonymiseUsernamesInFile(sInFile, bSkipFirstLine, sTempFile)
        Dim sOriginalFileName As String = s_GetNextFreeNumberedFilename(sInFile & "_original.bak")
        If bSaveOriginals Then
            IO.File.Move(sInFile, sOriginalFileName)
        Else
            IO.File.Delete(sInFile)
        End If
        System.Windows.Forms.Application.DoEvents()
        ' IO.File.Move won't overwrite an existing file
        IO.File.Move(sTempFile, sInFile)
    End Sub

    ''' <summary>
    ''' Every line is written back, including lines with no @; unlike the column methods, no row is
    ''' dropped.
    ''' </summary>
    Public Sub AnonymiseUsernamesInFile(ByRef sInFile As String, ByVal bSkipFirstLine As Boolean, ByRef sOutFile As String)
        Dim srInFile As System.IO.StreamReader
        Dim output As System.IO.StreamWriter
        Dim sLine As String
        srInFile = New System.IO.StreamReader(sInFile)
        output = New System.IO.StreamWriter(sOutFile)
        sLine = srInFile.ReadLine()
        If sLine IsNot Nothing Then
            If bSkipFirstLine Then
                output.WriteLine(sLine)
                sLine = srInFile.ReadLine()
            End If
        End If
        Do While sLine IsNot Nothing
            AnonymiseUsernamesInText(sLine)
            output.WriteLine(sLine)
            sLine = srInFile.ReadLine
        Loop
        srInFile.Close()
        output.Close()
    End Sub

    ''' <summary>
    ''' Finds each @ in sText, measures the name after it with i_UsernameEnd, and splices @ plus the
    ''' pseudonym in its place, scanning left to right until no further @ is found.
    ''' </summary>
    Private Sub AnonymiseUsernamesInText(ByRef sText As String)
        Dim iAt As Integer, iEndUsername As Integer
        Dim sUsername As String
        Dim iUserNumber As Integer

        Dim sMaleFile As String = sgGenderFolder & "Male Names.txt"
        Dim sFemaleFile As String = sgGenderFolder & "Female Names.txt"

        ' Text under 2 characters cannot hold an @ and a name, so it is left unchanged.
        If sText Is Nothing OrElse sText.Length < 2 Then Exit Sub
        iAt = sText.IndexOf("@")
        If iAt < 0 Then Exit Sub
        Do While iAt >= 0 AndAlso iAt < sText.Length
            iEndUsername = i_UsernameEnd(sText, iAt)
            ' iEndUsername - iAt is the name length, so only names of 3 or more characters are
            ' replaced; e.g. @ab has length 2 and stays, as does a lone @ whose end equals iAt.
            If iEndUsername > iAt + 2 Then
                If igUsernameCount = igUsernameMax Then
                    igUsernameMax = igUsernameMax * 2
                    ReDim Preserve sgUsername(igUsernameMax)
                    ReDim Preserve igUsernameLessPtr(igUsernameMax)
                    ReDim Preserve igUsernameMorePtr(igUsernameMax)
                    ReDim Preserve igUsernameGender(igUsernameMax)
                End If
                sUsername = sText.Substring(iAt + 1, iEndUsername - iAt)
                iUserNumber = Trie.i_GetTriePositionForString(sUsername, sgUsername, igUsernameLessPtr, igUsernameMorePtr, igUsernameCount, False)
                If iUserNumber = igUsernameCount Then ' need to infer gender
                    igUsernameGender(iUserNumber) = i_InferGenderFromName(sUsername, sMaleFile, sFemaleFile)
                End If
                ' When the name reaches the end of the text nothing follows it, so the text is cut
                ' after the @ and the scan stops.
                If iEndUsername = sText.Length - 1 Then
                    sText = sText.Substring(0, iAt + 1) & s_GenderedUsernameAndNumber(iUserNumber)
                    Exit Sub
                Else
                    ' Splices the pseudonym between the text before the @ and the text after the
                    ' name; positions after this point shift by the change in length.
                    sText = sText.Substring(0, iAt) & "@" & s_GenderedUsernameAndNumber(iUserNumber) & sText.Substring(iEndUsername + 1)
                End If
            End If
            ' Searches the updated text from just after this @, so the next mention found lies
            ' beyond it.
            iAt = sText.IndexOf("@", iAt + 1)
        Loop
    End Sub

    ''' <summary>
    ''' Treats the whole of sText as one username and replaces it with @ and its pseudonym; Nothing
    ''' or empty text is left as it is.
    ''' </summary>
    Private Sub AnonymiseUsernameInEntireText(ByRef sText As String)
        ' Static locals are set on the first call only, so a later change to sgGenderFolder is not
        ' seen by this method.
        Static sMaleFile As String = sgGenderFolder & "Male Names.txt"
        Static sFemaleFile As String = sgGenderFolder & "Female Names.txt"

        Dim iUserNumber As Integer

        If sText Is Nothing OrElse sText.Length < 1 Then Exit Sub
        If igUsernameCount = igUsernameMax Then
            igUsernameMax = igUsernameMax * 2
            ReDim Preserve sgUsername(igUsernameMax)
            ReDim Preserve igUsernameLessPtr(igUsernameMax)
            ReDim Preserve igUsernameMorePtr(igUsernameMax)
            ReDim Preserve igUsernameGender(igUsernameMax)
        End If

        iUserNumber = Trie.i_GetTriePositionForString(sText, sgUsername, igUsernameLessPtr, igUsernameMorePtr, igUsernameCount, False)
        If iUserNumber = igUsernameCount Then ' need to infer gender
            igUsernameGender(iUserNumber) = i_InferGenderFromName(sText, sMaleFile, sFemaleFile)
        End If
        sText = "@" & s_GenderedUsernameAndNumber(iUserNumber)
    End Sub

    ''' <summary>
    ''' The pseudonym for an index: the label s_GenderedUsername gives for the stored gender code,
    ''' followed by the index, e.g. index 42 gives that label then 42.
    ''' </summary>
    Private Function s_GenderedUsernameAndNumber(ByVal iUserNumber As Integer)
        Return s_GenderedUsername(igUsernameGender(iUserNumber)) & iUserNumber
    End Function

    ''' <summary>
    ''' Returns the index of the last character of the name after the @ at iAtPos, or iAtPos itself
    ''' when no name follows.
    ''' </summary>
    Private Function i_UsernameEnd(ByRef sText As String, ByVal iAtPos As Integer) As Integer
        Dim i As Integer
        ' twitter name can be only alphabetic chars, digits, underscores (not first), and full stops (but not last)
        For i = iAtPos + 1 To sText.Length - 1
            ' Lowercasing lets upper-case letters match the a to z range; any character not listed
            ' ends the name.
            Select Case sText.Substring(i, 1).ToLower
                Case "a" To "z", "0" To "9", "_", "-", "."
                    ' letters, numbers, underscore, dash don't change
                Case Else
                    Exit For
            End Select
        Next i
        ' Trailing full stops are not part of the name. When the @ is the last character, this
        ' equals iAtPos.
        i -= 1
        ' After the loop i is the first non-name character, or sText.Length if the name reaches
        ' the end, hence the step back; e.g. in "hi @bob. x" with the @ at 3, the scan stops at 8,
        ' steps back to 7, drops the dot and returns 6.
        Do While i > iAtPos AndAlso sText.Substring(i, 1) = "."
            i -= 1
        Loop
        Return i
    End Function

End Class
