Module GraphDrawing
    'This code is used to create .jpg images of the Graph display

    'pens dispose 
    'brushes dispose
    'font dispose

    '2 types of graph
    'time series
    'bar  for weekdays or times of day

    'Number of subgraphs
    'Single graph
    'Multiline

    'Y-axis labels
    'auto scale
    'fixed scale perhaps as %

    Public GraphDrawingMissingValue As Integer = -999
    ''' <summary>
    ''' Values and labels are 1-based, indexes 1 to iGraphDataPoints. A point equal to
    ''' GraphDrawingMissingValue breaks the line, because a segment is drawn only when both its ends
    ''' are present.
    ''' </summary>
    Public Sub DrawLineGraph(ByRef g As Graphics, ByVal iGraphMinXPos As Integer, ByVal iGraphMaxXPos As Integer,
                             ByVal iGraphMinYPos As Integer, ByVal iGraphMaxYPos As Integer, ByRef sGraphXLabels() As String,
                             ByRef fGraphYValues() As Double, ByVal iGraphDataPoints As Integer, ByRef sGraphTitle As String,
                             ByRef cColor As Color,
                             Optional ByVal bClearPreviousGraph As Boolean = True, Optional ByVal fMaxY As Double = 0.0#,
                             Optional ByVal bShowPercentageLabelsOnYAxis As Boolean = False, Optional ByVal iLineWeight As Integer = 1)

        'g = the graphics object to draw on
        'iGfx left most or min graph x value - allows a small font to be drawn to left
        'iGfx MaxX maximum or right most x value usually just uses some of g width
        'iGfxMinY is top, most positive graph y value
        'iGfxmaxy is bottom, most negative graph y value
        Dim iGraphLoopCount As Integer
        Dim pPen As Pen
        Dim StartPoint As Point
        Dim EndPoint As Point
        'First paint white background
        If bClearPreviousGraph = True Then
            ' Background and axes are drawn only when clearing, so a call with bClearPreviousGraph
            ' False overlays another series on the same area. To keep both series on one scale,
            ' pass the first series' maximum as fMaxY.
            drawBackgroundWhite(g, iGraphMinXPos, iGraphMaxXPos, iGraphMinYPos, iGraphMaxYPos)
        End If

        If bClearPreviousGraph = True Then
            DrawAxes(g, iGraphMinXPos, iGraphMaxXPos, iGraphMinYPos, iGraphMaxYPos)
        End If

        ' fMaxY acts as a floor on the scale. A larger value in the data raises it, and the raised
        ' value is also what LabelYAxis prints.
        For iGraphLoopCount = 1 To iGraphDataPoints
            If fMaxY < fGraphYValues(iGraphLoopCount) Then fMaxY = fGraphYValues(iGraphLoopCount)
        Next

        pPen = New Pen(cColor)
        pPen.Width = iLineWeight
        pPen.EndCap = System.Drawing.Drawing2D.LineCap.Square

        Try
            For iGraphLoopCount = 1 To iGraphDataPoints - 1
                If fGraphYValues(iGraphLoopCount) <> GraphDrawingMissingValue Then
                    If fGraphYValues(iGraphLoopCount + 1) <> GraphDrawingMissingValue Then
                        ' Points are spread evenly: with x from 50 to 450 and 5 points the step is
                        ' 100, so point 3 sits at 250. With a single point this loop does not run.
                        StartPoint.X = iGraphMinXPos + ((iGraphLoopCount - 1) * (iGraphMaxXPos - iGraphMinXPos) / (iGraphDataPoints - 1))
                        EndPoint.X = iGraphMinXPos + (iGraphLoopCount * (iGraphMaxXPos - iGraphMinXPos) / (iGraphDataPoints - 1))
                        ' fMaxY maps to the top, iGraphMinYPos, and 0 to the bottom. With y from
                        ' 20 to 220, a value of 25 out of 100 gives 20 + 200 × 0.75 = 170.
                        StartPoint.Y = iGraphMinYPos + ((iGraphMaxYPos - iGraphMinYPos) * (1 - fGraphYValues(iGraphLoopCount) / fMaxY))
                        EndPoint.Y = iGraphMinYPos + ((iGraphMaxYPos - iGraphMinYPos) * (1 - fGraphYValues(iGraphLoopCount + 1) / fMaxY))
                        g.DrawLine(pPen, StartPoint, EndPoint)
                    End If
                End If
            Next
        Catch ex As Exception
            ' The error is reported and not rethrown, so the pen is still disposed and the labels
            ' and title are still drawn.
            MsgBox("Error drawing graph at point " & iGraphLoopCount & " out of " & iGraphDataPoints & vbCrLf & ex.Message)
        End Try

        pPen.Dispose()
        'Now we label the axes
        LabelYAxis(g, iGraphMinXPos, iGraphMaxXPos, iGraphMinYPos, iGraphMaxYPos, fMaxY, bShowPercentageLabelsOnYAxis)
        ' Labels and title come after the lines so they are painted over them.
        LabelXAxis(g, iGraphMinXPos, iGraphMaxXPos, iGraphMinYPos, iGraphMaxYPos, sGraphXLabels, iGraphDataPoints)

        'Finally draw the title of the series at top of main axis
        DrawTitle(g, iGraphMinXPos, iGraphMaxXPos, iGraphMinYPos, iGraphMaxYPos, sGraphTitle)

    End Sub

    Public Sub DrawHorizontalLineOnLineGraph(ByRef g As Graphics, ByVal iGraphMinX As Integer, ByVal iGraphMaxX As Integer,
                                             ByVal iGraphMinY As Integer, ByVal iGraphMaxY As Integer,
                                             ByVal fYLineToDraw As Double, ByVal fMaxY As Double, ByRef sLineLabel As String)
        'g = the graphics object to draw on
        'iGfx left most or min graph x value - allows a small font to be drawn to left
        'iGfx MaxX maximum or right most x value usually just uses some of g width
        'iGfxMinY is top, most positive graph y value
        'iGfxmaxy is bottom, most negative graph y value

        Dim iTempPos As Integer
        Dim pPen As Pen
        Dim pLabelFont As Font
        Dim pSolidBrush As SolidBrush
        Dim StartPoint As Point
        Dim EndPoint As Point

        'Only draw and label the line if there is a scale
        If fMaxY = 0 Then Exit Sub
        'This draws a line across the graph ignoring the Y axis
        pPen = New Pen(Color.Black)
        pPen.Width = 1 'MARGINALLY REDUCED TO HELP LOOK
        pPen.EndCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor
        ' Same mapping as the line graph. With y from 20 to 220, a value of 50 out of 100 gives
        ' 220 − 100 = 120.
        iTempPos = iGraphMaxY - ((iGraphMaxY - iGraphMinY) * fYLineToDraw / fMaxY)
        StartPoint.X = iGraphMinX
        EndPoint.X = iGraphMaxX
        StartPoint.Y = iTempPos
        EndPoint.Y = iTempPos
        g.DrawLine(pPen, StartPoint, EndPoint)
        pPen.Dispose()

        pLabelFont = New Font("San Serif", 8, FontStyle.Bold)
        pSolidBrush = New SolidBrush(Color.Black)
        ' The label is right-aligned 2 pixels left of the graph's left edge, level with the line.
        g.DrawString(sLineLabel, pLabelFont, pSolidBrush, iGraphMinX - g.MeasureString(sLineLabel, pLabelFont).Width - 2, iTempPos)
        pSolidBrush.Dispose()
        pLabelFont.Dispose()

    End Sub

    ''' <summary>
    ''' Values are indexed (line, point), both from 1. All lines share one scale whose floor is 0,
    ''' and the Y labels always carry a %.
    ''' </summary>
    Public Sub DrawLineGraphs(ByRef g As Graphics, ByVal iGraphMinX As Integer, ByVal iGraphMaxX As Integer,
                             ByVal iGraphMinY As Integer, ByVal iGraphMaxY As Integer, ByRef sGraphXLabels() As String,
                             ByRef fGraphYValues(,) As Double, ByRef sGraphLineName() As String,
                              ByVal iGraphLines As Integer, ByVal iGraphDataPoints As Integer, ByRef sGraphTitle As String)
        'g = the graphics object to draw from
        'iGfx left most or min graph x value - allows a small font to be drawn to left
        'iGfx MaxX maximum or right most x value usually just uses some of g width
        'iGfxMinY is top, most positive graph y value
        'iGfxmaxy is bottom, most negative graph y value
        Dim iGraphLoopCount As Integer
        Dim iGraphLineCount As Integer
        Dim fMaxGraphValue As Double
        Dim pPen As Pen
        Dim pLabelFont As Font
        Dim pSolidBrush As SolidBrush
        Dim StartPoint As Point
        Dim EndPoint As Point
        pLabelFont = New Font("San Serif", 8, FontStyle.Bold)

        'First paint white background
        drawBackgroundWhite(g, iGraphMinX, iGraphMaxX, iGraphMinY, iGraphMaxY)

        DrawAxes(g, iGraphMinX, iGraphMaxX, iGraphMinY, iGraphMaxY)

        For iGraphLineCount = 1 To iGraphLines
            For iGraphLoopCount = 1 To iGraphDataPoints
                If fMaxGraphValue < fGraphYValues(iGraphLineCount, iGraphLoopCount) Then
                    fMaxGraphValue = fGraphYValues(iGraphLineCount, iGraphLoopCount)
                End If
            Next iGraphLoopCount
        Next iGraphLineCount

        For iGraphLineCount = 1 To iGraphLines
            pPen = New Pen(cColourList(iGraphLineCount))
            pPen.Width = 1
            pPen.EndCap = System.Drawing.Drawing2D.LineCap.Square

            For iGraphLoopCount = 1 To iGraphDataPoints - 1
                If fMaxGraphValue = 0 Then Exit For
                StartPoint.X = iGraphMinX + ((iGraphLoopCount - 1) * (iGraphMaxX - iGraphMinX) / (iGraphDataPoints - 1))
                EndPoint.X = iGraphMinX + (iGraphLoopCount * (iGraphMaxX - iGraphMinX) / (iGraphDataPoints - 1))
                StartPoint.Y = iGraphMinY + ((iGraphMaxY - iGraphMinY) * (1 - fGraphYValues(iGraphLineCount, iGraphLoopCount) / fMaxGraphValue))
                EndPoint.Y = iGraphMinY + ((iGraphMaxY - iGraphMinY) * (1 - fGraphYValues(iGraphLineCount, iGraphLoopCount + 1) / fMaxGraphValue))
                g.DrawLine(pPen, StartPoint, EndPoint)
            Next iGraphLoopCount

            pPen.Dispose()
            pSolidBrush = New SolidBrush(cColourList(iGraphLineCount))
            ' Each line's name is drawn at mid-width in its own colour, one text height lower per
            ' line, as a key.
            g.DrawString(sGraphLineName(iGraphLineCount), pLabelFont, pSolidBrush, CSng(iGraphMinX + (iGraphMaxX - iGraphMinX) / 2), iGraphMinY + g.MeasureString(sGraphLineName(iGraphLineCount), pLabelFont).Height * iGraphLineCount)
            pSolidBrush.Dispose()
        Next iGraphLineCount
        pLabelFont.Dispose()

        'Now we label the axes
        LabelYAxis(g, iGraphMinX, iGraphMaxX, iGraphMinY, iGraphMaxY, fMaxGraphValue, True)
        LabelXAxis(g, iGraphMinX, iGraphMaxX, iGraphMinY, iGraphMaxY, sGraphXLabels, iGraphDataPoints)

        'Finally draw the title of the series at top of main axis
        DrawTitle(g, iGraphMinX, iGraphMaxX, iGraphMinY, iGraphMaxY, sGraphTitle)

    End Sub

    ''' <summary>
    ''' Only the plot rectangle is cleared, so labels and titles drawn outside it stay.
    ''' </summary>
    Private Sub drawBackgroundWhite(ByRef g As Graphics, ByVal iGraphMinX As Integer, ByVal iGraphMaxX As Integer,
                             ByVal iGraphMinY As Integer, ByVal iGraphMaxY As Integer)
        'FILLS IN MAIN COLOUR
        Dim pSolidBrush As SolidBrush
        Dim pRectangle As Rectangle
        pSolidBrush = New SolidBrush(Color.White)
        pRectangle = New Rectangle(iGraphMinX, iGraphMinY, iGraphMaxX - iGraphMinX, iGraphMaxY - iGraphMinY)
        g.FillRectangle(pSolidBrush, pRectangle)
        pSolidBrush.Dispose()
    End Sub

    Private Function cColourList(ByVal iID As Integer) As Color

        Select Case iID
            Case 1
                cColourList = Color.Black
            Case 2
                cColourList = Color.Red
            Case 3
                cColourList = Color.Blue
            Case 4
                cColourList = Color.Pink
            Case 5
                cColourList = Color.Green
            Case 6
                cColourList = Color.Orange
            Case 7
                cColourList = Color.LightBlue
            Case 8
                cColourList = Color.Purple
            Case Else
                cColourList = Color.Black
        End Select

    End Function
    Private Sub DrawTitle(ByRef g As Graphics, ByVal iGraphMinX As Integer, ByVal iGraphMaxX As Integer,
                             ByVal iGraphMinY As Integer, ByVal iGraphMaxY As Integer, ByRef sGraphTitle As String)

        Dim pLabelFont As Font
        Dim pSolidBrush As SolidBrush
        Dim iTempPos As Integer
        'Finally draw the title of the series at top of main axis
        If sGraphTitle Is Nothing Then Exit Sub
        If sGraphTitle = "" Then Exit Sub
        pLabelFont = New Font("San Serif", 12, FontStyle.Bold)
        pSolidBrush = New SolidBrush(Color.Black)
        ' Centres the title over the plot and sets it just above the top edge.
        iTempPos = iGraphMinX + ((iGraphMaxX - iGraphMinX) - g.MeasureString(sGraphTitle, pLabelFont).Width) / 2
        g.DrawString(sGraphTitle, pLabelFont, pSolidBrush, iTempPos, iGraphMinY - g.MeasureString(sGraphTitle, pLabelFont).Height)
        pSolidBrush.Dispose()
        pLabelFont.Dispose()
    End Sub

    Private Sub DrawAxes(ByRef g As Graphics, ByVal iGraphMinX As Integer, ByVal iGraphMaxX As Integer,
                             ByVal iGraphMinY As Integer, ByVal iGraphMaxY As Integer)
        'Draws X and Y left and bottom axes
        Dim pPen As Pen
        Dim StartPoint As Point
        Dim EndPoint As Point
        pPen = New Pen(Color.Black)
        pPen.Width = 2
        ' With ArrowAnchor end caps, each axis is drawn from the origin outwards so the arrows
        ' land at the right and at the top.
        pPen.EndCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor
        'First draw axes
        StartPoint.X = iGraphMinX
        EndPoint.X = iGraphMaxX
        StartPoint.Y = iGraphMaxY
        EndPoint.Y = iGraphMaxY
        g.DrawLine(pPen, StartPoint, EndPoint)
        StartPoint.X = iGraphMinX
        EndPoint.X = iGraphMinX
        StartPoint.Y = iGraphMaxY
        EndPoint.Y = iGraphMinY
        g.DrawLine(pPen, StartPoint, EndPoint)
        pPen.Dispose()

    End Sub
    Private Sub LabelYAxis(ByRef g As Graphics, ByVal iGraphMinX As Integer, ByVal iGraphMaxX As Integer,
                             ByVal iGraphMinY As Integer, ByVal iGraphMaxY As Integer, ByVal fMaxY As Double,
                             ByVal bShowPercentageLabels As Boolean)
        Dim sTempString As String
        Dim pLabelFont As Font
        Dim pSolidBrush As SolidBrush


        ' Only the maximum and zero are labelled, and nothing at all is labelled on a zero scale.
        If fMaxY = 0 Then Exit Sub 'Quick bug fix
        ' "#.###" keeps up to three decimals and no leading zero: 12.3456 shows as 12.346 and 0.25
        ' as .25.
        sTempString = Format(fMaxY, "#.###")
        'Format is VB function to set numbers nice to print in correct lengths/decimal places etc.
        pLabelFont = New Font("San Serif", 8, FontStyle.Bold)
        pSolidBrush = New SolidBrush(Color.Black)
        If bShowPercentageLabels = True Then sTempString = sTempString & "%"
        g.DrawString(sTempString, pLabelFont, pSolidBrush, iGraphMinX - g.MeasureString(sTempString, pLabelFont).Width - 2, iGraphMinY)
        If bShowPercentageLabels = True Then
            sTempString = "0%"
        Else
            sTempString = "0"
        End If
        ' The 0 is lifted 4 pixels so it sits level with the bottom axis.
        g.DrawString(sTempString, pLabelFont, pSolidBrush, iGraphMinX - g.MeasureString(sTempString, pLabelFont).Width - 2, iGraphMaxY - 4)
        pSolidBrush.Dispose()
        pLabelFont.Dispose()

    End Sub
    Private Sub LabelXAxis(ByRef g As Graphics, ByVal iGraphMinX As Integer, ByVal iGraphMaxX As Integer,
                             ByVal iGraphMinY As Integer, ByVal iGraphMaxY As Integer, ByRef sGraphXLabels() As String, ByVal iGraphDataPoints As Integer)
        Dim sTempString As String
        Dim pLabelFont As Font
        Dim pSolidBrush As SolidBrush

        ' With no points there are no labels to draw.
        If iGraphDataPoints = 0 Then Exit Sub
        pLabelFont = New Font("San Serif", 8, FontStyle.Bold)
        pSolidBrush = New SolidBrush(Color.Black)
        'Now add x axis labels

        sTempString = sGraphXLabels(1)

        ' Only the first and last labels are drawn, one text height below the axis. The first ends
        ' at the left edge and the last starts at the right edge.
        g.DrawString(sTempString, pLabelFont, pSolidBrush, iGraphMinX - g.MeasureString(sTempString, pLabelFont).Width, CSng(iGraphMaxY + g.MeasureString(sTempString, pLabelFont).Height))

        sTempString = sGraphXLabels(iGraphDataPoints)

        g.DrawString(sTempString, pLabelFont, pSolidBrush, CSng(iGraphMaxX), CSng(iGraphMaxY + g.MeasureString(sTempString, pLabelFont).Height))

        pSolidBrush.Dispose()
        pLabelFont.Dispose()


    End Sub

End Module
