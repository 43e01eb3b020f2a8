Option Strict Off
Option Explicit On
Partial Public Class Network
    Inherits System.Windows.Forms.Form

    Private Sub frmNetwork_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Node names are drawn in the default font, which otherwise only the font dialog sets
        fntgDefaultFont = fdgFont.Font
        Call ShowNodeInfoAllNodes()
        ' The form has its final size only now, so put the tabs against its right edge
        Call frmNetwork_Resize(Me, e)

        ' Load the network that the calling window asked for
        If sgPajekFileToLoad <> "" Then
            Call LoadPajekOrWebNetworkFromFile(sgPajekFileToLoad)
        Else
            Call ShowGraphInfo()
        End If
    End Sub

    Private Sub frmNetwork_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Arrows are drawn before nodes so the nodes cover the line ends
        Call DrawArrows(e.Graphics, 0, 0)
        Call DrawNodes(e.Graphics, 0, 0)

        ' Size of the drawn network in inches at igPxIn pixels per inch
        If igNodeCount > 0 Then
            sbpPrintDimensions.Text = "Print: " & Format((igMaxDrawnX - igMinDrawnX) / igPxIn, "0.00") & " x " & _
                                      Format((igMaxDrawnY - igMinDrawnY) / igPxIn, "0.00") & " in"
        End If
    End Sub

    ''' <summary>
    ''' Radius in pixels of node iNode as drawn: its size times the node size scroll bar (10 = 100%),
    ''' halved. With "Nodes can have different sizes" off every node is drawn at size 10.
    ''' </summary>
    Private Function f_NodeRadiusDrawn(ByVal iNode As Integer) As Single
        If mnuNodesCanHaveDifferentSizes.Checked Then
            Return fgNodeSize(iNode) * hsbNodeSize.Value / 20
        Else
            Return 10 * hsbNodeSize.Value / 20
        End If
    End Function

    ''' <summary>
    ''' Width in pixels of arrow iArrow as drawn: its width times the arrow width scroll bar (10 =
    ''' 100%). With "Arrows can have different widths" off every arrow is drawn at width 1.
    ''' </summary>
    Private Function f_ArrowWidthDrawn(ByVal iArrow As Integer) As Single
        If mnuArrowsHaveDifferentWidths.Checked Then
            Return fgArrowWidth(iArrow) * hsbArrowWidth.Value / 10
        Else
            Return hsbArrowWidth.Value / 10
        End If
    End Function

    ''' <summary>
    ''' Draws every arrow between its nodes, the twin of DrawNodes. With arrow heads on, the line
    ''' stops at the edge of the target node under a filled head.
    ''' </summary>
    Public Sub DrawArrows(ByRef g As Drawing.Graphics, Optional ByVal iOffsetX As Int32 = 0, Optional ByVal iOffsetY As Int32 = 0)

        Dim iArrow As Int32
        Dim iSource As Int32
        Dim iTarget As Int32
        Dim fX1, fY1, fX2, fY2, fDX, fDY, fLength As Single
        Dim fWidth As Single
        Dim fHeadLength As Single
        Dim sbpPen As New System.Drawing.Pen(cgDefaultArrowColour)
        Dim sbbBrush As New System.Drawing.SolidBrush(cgDefaultArrowColour)
        Dim ptHead(2) As PointF

        For iArrow = 1 To igArrowCount
            iSource = igArrowSource(iArrow)
            iTarget = igArrowTarget(iArrow)
            fDX = igNodeX(iTarget) - igNodeX(iSource)
            fDY = igNodeY(iTarget) - igNodeY(iSource)
            fLength = CSng(Math.Sqrt(fDX * fDX + fDY * fDY))

            ' Twin arrows are moved apart, each to its own left, so both show
            If mnuPreventArrowOverlap.Checked AndAlso fLength > 0 Then
                If i_GetArrowTwin(iArrow) <> iArrow Then
                    igArrowDisplaceX(iArrow) = CInt(fDY / fLength * (f_ArrowWidthDrawn(iArrow) / 2 + 1))
                    igArrowDisplaceY(iArrow) = CInt(-fDX / fLength * (f_ArrowWidthDrawn(iArrow) / 2 + 1))
                Else
                    igArrowDisplaceX(iArrow) = 0
                    igArrowDisplaceY(iArrow) = 0
                End If
            End If

            fX1 = iOffsetX + igNodeX(iSource) + igArrowDisplaceX(iArrow)
            fY1 = iOffsetY + igNodeY(iSource) + igArrowDisplaceY(iArrow)
            fX2 = iOffsetX + igNodeX(iTarget) + igArrowDisplaceX(iArrow)
            fY2 = iOffsetY + igNodeY(iTarget) + igArrowDisplaceY(iArrow)

            If mnuArrowsCanHaveDifferentColors.Checked AndAlso Not cgArrowColor(iArrow).IsEmpty Then
                sbpPen.Color = cgArrowColor(iArrow)
            Else
                sbpPen.Color = cgDefaultArrowColour
            End If
            fWidth = f_ArrowWidthDrawn(iArrow)
            sbpPen.Width = fWidth

            If mnuDrawArrowsOnLines.Checked AndAlso fLength > f_NodeRadiusDrawn(iTarget) Then
                ' Head tip on the edge of the target node, base one head length back
                fHeadLength = 6 + 2 * fWidth
                fX2 = fX2 - fDX / fLength * f_NodeRadiusDrawn(iTarget)
                fY2 = fY2 - fDY / fLength * f_NodeRadiusDrawn(iTarget)
                ptHead(0) = New PointF(fX2, fY2)
                ptHead(1) = New PointF(fX2 - fDX / fLength * fHeadLength + fDY / fLength * fHeadLength / 2, fY2 - fDY / fLength * fHeadLength - fDX / fLength * fHeadLength / 2)
                ptHead(2) = New PointF(fX2 - fDX / fLength * fHeadLength - fDY / fLength * fHeadLength / 2, fY2 - fDY / fLength * fHeadLength + fDX / fLength * fHeadLength / 2)
                sbbBrush.Color = sbpPen.Color
                g.FillPolygon(sbbBrush, ptHead)
                fX2 = fX2 - fDX / fLength * fHeadLength
                fY2 = fY2 - fDY / fLength * fHeadLength
            End If

            g.DrawLine(sbpPen, fX1, fY1, fX2, fY2)
        Next iArrow

        sbpPen.Dispose()
        sbbBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a box round the key entries recorded by the last DrawNodes, including the key nodes
    ''' drawn to the left of their text. Nothing is drawn when no key text was recorded.
    ''' </summary>
    Private Sub DrawKeyBox(ByRef g As Drawing.Graphics)

        Dim iNode As Int32
        Dim fMaxRadius As Single

        If mnuDrawBoxAroundKey.Checked AndAlso igKeyMaxX >= 0 Then
            For iNode = igNodeCount + 1 To igNodeCount + igInformationalNodes
                If f_NodeRadiusDrawn(iNode) > fMaxRadius Then fMaxRadius = f_NodeRadiusDrawn(iNode)
            Next iNode
            g.DrawRectangle(Pens.Black, igKeyMinX - 8 - fMaxRadius - 4, igKeyMinY - fMaxRadius - 4, _
                            igKeyMaxX - igKeyMinX + 8 + fMaxRadius + 8, igKeyMaxY - igKeyMinY + fMaxRadius + 8)
        End If

    End Sub

    ''' <summary>
    ''' Returns the arrow whose drawn line passes closest to (x, y), if it is within iTolerance
    ''' pixels of the line's edge, or 0 when no arrow is that close.
    ''' </summary>
    Private Function i_IdentifyClosestArrow(ByVal x As Int32, ByVal y As Int32, ByVal iTolerance As Int32) As Int32

        Dim iArrow As Int32
        Dim iClosestArrow As Int32
        Dim fX1, fY1, fDX, fDY, fT, fDistance As Double
        Dim fMinDistance As Double = Double.MaxValue

        For iArrow = 1 To igArrowCount
            fX1 = igNodeX(igArrowSource(iArrow)) + igArrowDisplaceX(iArrow)
            fY1 = igNodeY(igArrowSource(iArrow)) + igArrowDisplaceY(iArrow)
            fDX = igNodeX(igArrowTarget(iArrow)) - igNodeX(igArrowSource(iArrow))
            fDY = igNodeY(igArrowTarget(iArrow)) - igNodeY(igArrowSource(iArrow))
            ' Position of the nearest point along the line, kept between its two ends
            If fDX = 0 AndAlso fDY = 0 Then
                fT = 0
            Else
                fT = Math.Max(0, Math.Min(1, ((x - fX1) * fDX + (y - fY1) * fDY) / (fDX * fDX + fDY * fDY)))
            End If
            fDistance = Math.Sqrt((x - fX1 - fT * fDX) ^ 2 + (y - fY1 - fT * fDY) ^ 2) - f_ArrowWidthDrawn(iArrow) / 2
            If fDistance < fMinDistance Then
                fMinDistance = fDistance
                iClosestArrow = iArrow
            End If
        Next iArrow

        If fMinDistance <= iTolerance Then
            Return iClosestArrow
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Returns the arrow running the other way between the same two nodes, or iArrow itself when
    ''' there is none. Twins are worked out once, and again when a stored twin no longer fits.
    ''' </summary>
    Private Function i_GetArrowTwin(ByVal iArrow As Int32) As Int32

        Dim iTwin As Int32 = igArrowTwin(iArrow)
        If bgArrowTwinsCalculated AndAlso (iTwin = iArrow OrElse (iTwin >= 1 AndAlso iTwin <= igArrowCount AndAlso _
           igArrowSource(iTwin) = igArrowTarget(iArrow) AndAlso igArrowTarget(iTwin) = igArrowSource(iArrow))) Then
            Return iTwin
        End If

        Dim dicArrows As New Dictionary(Of Long, Int32)
        Dim lKey As Long
        For iArrowCounter As Int32 = 1 To igArrowCount
            lKey = CLng(igArrowSource(iArrowCounter)) * (MAX_NODES + 1) + igArrowTarget(iArrowCounter)
            If Not dicArrows.ContainsKey(lKey) Then dicArrows.Add(lKey, iArrowCounter)
        Next iArrowCounter
        For iArrowCounter As Int32 = 1 To igArrowCount
            lKey = CLng(igArrowTarget(iArrowCounter)) * (MAX_NODES + 1) + igArrowSource(iArrowCounter)
            If igArrowSource(iArrowCounter) <> igArrowTarget(iArrowCounter) AndAlso dicArrows.ContainsKey(lKey) Then
                igArrowTwin(iArrowCounter) = dicArrows(lKey)
            Else
                igArrowTwin(iArrowCounter) = iArrowCounter
            End If
        Next iArrowCounter
        bgArrowTwinsCalculated = True

        Return igArrowTwin(iArrow)

    End Function

End Class
