Module modRandomize
    Dim igDrawSize As Integer
    Dim igSlotDrawn() As Integer

    ''' <summary>
    ''' A positive size resets the draw to the range 1..size and returns 0. Each later call returns
    ''' a number from that range not yet drawn. A reset must come before the first draw, because
    ''' igSlotDrawn stays unallocated until then.
    ''' </summary>
    Public Function i_NextRandomSelection(Optional ByRef iNewArraySize As Integer = 0) As Integer
        'myRandomize[]: In this module-level code, ensure that the random number generator 
        'is reinitialized each time by calling Randomize.

        Dim i As Integer
        Dim iRndResult As Integer


        'x. Firstly, determine if reinitialising (restarting) function
        If iNewArraySize > 0 Then
            Randomize()
            If igDrawSize = iNewArraySize Then
                For i = 1 To igDrawSize
                    igSlotDrawn(i) = 0
                Next i
            Else
                ' Index 0 is never used. Slots 1..igDrawSize hold 0 when free and -1 when drawn.
                ReDim igSlotDrawn(iNewArraySize)
                igDrawSize = iNewArraySize
            End If
            Return 0
        End If


        iRndResult = Int(Rnd() * igDrawSize + 1)
        If igSlotDrawn(iRndResult) <> 0 Then
            ' On a collision the scan goes up and wraps, or down and wraps, chosen 50/50, and
            ' takes the first free slot.
            If Rnd() > 0.5 Then
                For i = iRndResult + 1 To igDrawSize
                    If igSlotDrawn(i) <> -1 Then
                        igSlotDrawn(i) = -1
                        Return i
                    End If
                Next i
                For i = 1 To iRndResult - 1
                    If igSlotDrawn(i) <> -1 Then
                        igSlotDrawn(i) = -1
                        Return i
                    End If
                Next i
            Else
                For i = iRndResult - 1 To 1 Step -1
                    If igSlotDrawn(i) <> -1 Then
                        igSlotDrawn(i) = -1
                        Return i
                    End If
                Next i
                For i = igDrawSize To iRndResult + 1 Step -1
                    If igSlotDrawn(i) <> -1 Then
                        igSlotDrawn(i) = -1
                        Return i
                    End If
                Next i
            End If
            ' This is reached only after all igDrawSize numbers are drawn, and the function then returns
            ' 0.
            MsgBox("Error! Can't find random number!")
        Else
            igSlotDrawn(iRndResult) = -1
            Return iRndResult
        End If
    End Function
End Module
