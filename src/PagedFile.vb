Option Explicit On
Imports System.IO

Public Class PagedFile
    'This opens a PagedFile and loads a page
    'It's controled by PagedFileEqualWidth which manages multiple pagefiles
    'If no pages correspond to the search parameters (width, ID position)
    'it moves to the next, adjacent file

    'A data file consists of page that contain valud
    'The file is divided into pages. Each page begins with a
    'value (VY) which is treated as the y index. Subsequent
    'values (V1...Vn) correspond to the list of x values that are pressent
    'for the value Vy. In the file, the values are written as Vy,Vn,V1...Vn

    'The data is written in integer form (i.e 4 byte numbers) to save space. There
    'is no easy way to do this by writing a normal text file (StreamWriter())
    'so instead it's done as a binary file. Binary file access in VB is horrible.
    'Each page is read as a byte array, then the bytes are converted to integers

    'NB Binary files are 1-based, not (as is normal) zero-based

    Public sgFileName As String
    Public igYValues() As Integer
    Public igYPagesCount As Integer

    Public igXValuesStart() As Integer
    Public igXValuesEnd() As Integer
    Public igXValues() As Integer

    Public igBytesPerInteger As Integer = 4


    Public Sub PrintPages(ByRef swOutput As StreamWriter)

        'Records the contents of a pageFile object to a stream
        If igYPagesCount < 1 Then Exit Sub
        Dim iY, iXstart, iXend, iX As Integer, iPagesize As Integer

        swOutput.WriteLine(sgFileName)
        swOutput.WriteLine("Page [Y,n:x1, x2,...xn]")
        For iY = 1 To igYPagesCount
            iPagesize = i_XValuesCount(iY)
            swOutput.Write(iY & " [" & igYValues(iY) & "," & iPagesize & ":")
            iXstart = igXValuesStart(iY)
            iXend = igXValuesEnd(iY)
            For iX = iXstart To iXend
                swOutput.Write(igXValues(iX) & ",") 'igXValues() are integers, everything else is byte
            Next iX
            swOutput.WriteLine("]")
            swOutput.WriteLine()
        Next iY

    End Sub

    ''' <summary>
    ''' Any existing file at this path is overwritten.
    ''' </summary>
    Public Sub PrintPageObject(ByRef sFilename As String)

        Dim swOutput As StreamWriter = New StreamWriter(sFilename)
        Try
            swOutput.WriteLine("Y pages count: " & igYPagesCount)
            swOutput.WriteLine("X values upper bound: " & UBound(igXValues))
            swOutput.WriteLine()
            Dim iY As Integer
            For iY = 1 To igYPagesCount
                swOutput.WriteLine(iY & " Y: " & igYValues(iY) & ", x range: " & igXValuesStart(iY) & "-" & igXValuesEnd(iY))
            Next iY
            PrintPages(swOutput)
        Finally
            swOutput.Close()
        End Try

    End Sub

    Public Function b_LoadAllPageFileData(ByRef sFileName As String, Optional ByVal bVerbose As Boolean = False) As Boolean

        If Not File.Exists(sFileName) Then
            igYPagesCount = 0
            Return False
        End If

        Dim iXvalueCount As Integer, ifileLen As Integer
        Dim iXIndex As Integer

        sgFileName = sFileName
        Dim tInfo As New System.IO.FileInfo(sFileName)
        ifileLen = CInt(tInfo.Length)

        iXvalueCount = ifileLen / igBytesPerInteger 'I stores it in Integer format, so the file length should be divisible by 4
        ReDim igXValues(0 To iXvalueCount * 2) 'unlimited capacity, but real length is not known

        FileOpen(1, sFileName, OpenMode.Binary, OpenAccess.Read)

        'Read all the x values with online notation of pages: Y - count - x1,x2,...xn
        Dim iLastXIndex As Integer

        Dim j As Integer = 0
        While Not EOF(1)
            ' Each FileGet into an Integer element reads the next 4 bytes, so j ends as the number
            ' of values read.
            FileGet(1, igXValues(j))
            j += 1
        End While

        ' This is the index of the last value read, not the count, so an empty file gives -1 and
        ' no pages.
        iLastXIndex = j - 1
        FileClose(1)
        '---------------------------------------------------
        'Determine total number of page records (Y values)

        igYPagesCount = 0
        Dim iPageStart As Integer = 0
        Dim iStartIndex As Integer, iLength As Integer

        ' Each page takes n+2 values (Y, n, x1..xn), so the next page header starts n+2 further
        ' on. For example, values 7,2,10,11,9,0 give page 1 at 0 and page 2 at 4, after which
        ' iPageStart = 6 passes the last index 5.
        While iPageStart < iLastXIndex
            igYPagesCount += 1
            iPageStart += igXValues(iPageStart + 1) + 2
        End While

        If igYPagesCount < 1 Then
            ' Returns True only when the file exists but yields no pages; a missing file and a
            ' full load both return False.
            Return True
        End If

        ' Page arrays are 1-based, so index 0 stays unused.
        ReDim igYValues(0 To igYPagesCount)
        ReDim igXValuesStart(0 To igYPagesCount)
        ReDim igXValuesEnd(0 To igYPagesCount)
        ' The second walk must follow exactly the same steps as the counting walk, or the arrays
        ' sized above would not fit.
        igYPagesCount = 0 'reset to zero and use for counting
        iPageStart = 0
        While iPageStart < iLastXIndex
            igYPagesCount += 1
            igYValues(igYPagesCount) = igXValues(iPageStart)
            iStartIndex = iPageStart + 2
            igXValuesStart(igYPagesCount) = iStartIndex
            iLength = igXValues(iPageStart + 1)
            ' A page with n = 0 gets End = Start - 1, so i_XValuesCount returns 0 and the print
            ' loops skip it.
            igXValuesEnd(igYPagesCount) = iStartIndex + iLength - 1
            iPageStart += igXValues(iPageStart + 1) + 2
        End While

        If bVerbose = True Then

            Dim iReply As Integer
            iReply = MsgBox("File size /" & igBytesPerInteger & " is " & iXvalueCount & ". X values loaded: " & iLastXIndex + 1 & " number of pages: " & igYPagesCount & vbCrLf & _
                            "Show all data?", MsgBoxStyle.YesNoCancel)
            If iReply = MsgBoxResult.Yes Then
                Dim sbValues As New System.Text.StringBuilder
                sbValues.Append("[")
                For iXIndex = 0 To iLastXIndex - 1
                    sbValues.Append(igXValues(iXIndex) & ",")
                Next iXIndex
                ' The last value goes on its own so the list ends without a trailing comma.
                sbValues.Append(igXValues(iLastXIndex) & "]")
                MsgBox(sbValues.ToString)
            End If

        End If

        Return False

    End Function

    Public Function i_XValuesCount(ByVal iYPageID As Integer) As Integer
        Return igXValuesEnd(iYPageID) - igXValuesStart(iYPageID) + 1
    End Function

End Class
