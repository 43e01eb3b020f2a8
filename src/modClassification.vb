''' <summary>
''' Reads tab-separated classification files that pair an object number with a class number, in two
''' shapes. LoadClassification keeps each line whose object and class numbers are both positive as
''' an entry in two parallel 1-based arrays, records class names from an optional third field, and
''' then hands both arrays to Sort.QuickSortNumbersWithNumbers over positions 1 to the kept count.
''' i_LoadClassificationSingleVector instead fills one array indexed directly by object number,
''' sized by a total the caller supplies. Both read through VB file number 1, and on a runtime error
''' both ask whether to go on, ending the program unless the user answers Yes.
''' </summary>
Module modClassification

    Public igClassifiedObject() As Integer
    Public igClassifiedObjectClass() As Integer

    Public igClassifiedObjectCount As Integer
    Public sgClassificationName() As String
    Public igClassificationCount As Integer

    Public Sub LoadClassification(ByRef sClassificationFileName As String, ByRef iObject() As Integer, ByRef iClassification() As Integer, ByRef iTotalObjects As Integer, ByRef sClassName() As String, ByRef iHighestClassNumber As Integer)
        On Error GoTo DiaErr1
        Dim sLine As String
        Dim iInStr As Integer
        Dim iInStr2 As Integer
        Dim iObjectID As Integer
        Dim iClassNumber As Integer

        ' The arrays are sized from the file's line count, so they can hold every line even if all
        ' are accepted; index 0 is left unused.
        iTotalObjects = modBasicFileOperations.i_CountLinesInFile(sClassificationFileName, False)
        ReDim iObject(iTotalObjects)
        ReDim iClassification(iTotalObjects)

        ' The total is reused as the write position, so after the loop it counts only the lines
        ' whose object and class numbers are both positive.
        iTotalObjects = 0
        ReDim sClassName(1000)
        iHighestClassNumber = 0

        FileOpen(1, sClassificationFileName, OpenMode.Input)
        While Not EOF(1)

            sLine = LineInput(1)
            iInStr = InStr(sLine, Chr(9))
            If iInStr > 0 Then
                iObjectID = Val(Left(sLine, iInStr - 1))
                iInStr2 = InStr(iInStr + 1, sLine, Chr(9))
                If iInStr2 > 0 Then iClassNumber = Val(Mid(sLine, iInStr + 1, iInStr2 - iInStr - 1)) Else iClassNumber = Val(Mid(sLine, iInStr + 1))
                If iObjectID > 0 And iClassNumber > 0 Then
                    iTotalObjects = iTotalObjects + 1
                    iObject(iTotalObjects) = iObjectID
                    iClassification(iTotalObjects) = iClassNumber
                    If iClassNumber > iHighestClassNumber Then
                        iHighestClassNumber = iClassNumber
                        ' Growth is checked only when a new highest class appears, which is enough
                        ' because any class past the bound must also exceed the previous highest;
                        ' class 1500 against a bound of 1000 grows the array to 3000 and keeps the
                        ' existing names.
                        If iClassNumber > UBound(sClassName) Then ReDim Preserve sClassName(iClassNumber * 2)
                    End If
                    ' For a line "17<tab>3<tab>Birds", object 17 gets class 3 and name 3 becomes
                    ' "Birds"; a later line naming class 3 replaces that name.
                    If iInStr2 > 0 Then sClassName(iClassNumber) = Mid(sLine, iInStr2 + 1)
                End If
            End If
        End While
        FileClose(1)

        Call Sort.QuickSortNumbersWithNumbers(iObject, iClassification, 1, iTotalObjects)

        Exit Sub
DiaErr1:
        If MsgBox("Error in LoadClassification! Perhaps file can't be opened or object/classification too big?" & vbCrLf & Err.Description & vbCrLf & sClassificationFileName & vbCrLf & "Do you wish to continue anyway?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            End
        Else
            ' Resume Next goes on from the statement after the one that failed, so reading
            ' continues past the error.
            Resume Next
        End If
    End Sub
    Public Function i_LoadClassificationSingleVector(ByRef iClassification() As Integer, ByRef iTotalObjects As Integer, ByRef sClassificationFileName As String) As Integer
        On Error GoTo DiaErr1

        Dim sLine As String
        Dim iInStr As Integer
        Dim iObjectID As Integer
        Dim iClassNumber As Integer
        Dim iClassificationCount As Integer

        ' Entries are indexed by object number, so objects with no line in the file stay 0, and
        ' the caller's iTotalObjects is the highest index that can be stored.
        ReDim iClassification(iTotalObjects)

        FileOpen(1, sClassificationFileName, OpenMode.Input)
        While Not EOF(1)

            sLine = LineInput(1)
            iInStr = InStr(sLine, Chr(9))
            If iInStr > 0 Then
                iObjectID = Val(Left(sLine, iInStr - 1))
                ' Unlike LoadClassification, the class is Val of the whole remainder after the
                ' first tab, and a class of 0 or less is stored as given.
                iClassNumber = Val(Mid(sLine, iInStr + 1))
                If iObjectID > 0 Then
                    If iObjectID > iTotalObjects Then
                        MsgBox("Error in " & sClassificationFileName & ". Classification given for object" & Str(iObjectID) & " when there should be a maximum of" & Str(iTotalObjects) & " objects!")
                    Else
                        ' Every stored line is counted, so a repeated object number counts twice
                        ' while its later class overwrites the earlier one.
                        iClassificationCount = iClassificationCount + 1
                        iClassification(iObjectID) = iClassNumber
                    End If
                End If
            End If
        End While
        FileClose(1)
        i_LoadClassificationSingleVector = iClassificationCount
        Exit Function
DiaErr1:
        If MsgBox("Error in i_LoadClassificationSingleVector! Perhaps file can't be opened or object/classification too big?" & vbCrLf & Err.Description & vbCrLf & sClassificationFileName & vbCrLf & "Do you wish to continue anyway?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            End
        Else
            Resume Next
        End If

    End Function

End Module
