Option Explicit On 
Imports System.IO
Module Stats

    ''' <summary>
    ''' This is a pooled two-proportion z: P is the combined proportion and SE = √(P(1−P)(1/n1 +
    ''' 1/n2)). Example: p1 = 0.3 and p2 = 0.2 with n1 = n2 = 100 give P = 0.25, SE ≈ 0.0612 and Z ≈
    ''' 1.63. The sign follows p1 − p2.
    ''' </summary>
    Public Function f_DifferencesInProportionsZ(ByVal p1 As Double, ByVal n1 As Int32, ByVal p2 As Double, ByVal n2 As Int32) As Double

        'this calculates the Z score of the difference between sample proportions (used for testing differences
        'between means). For equality see:
        'Hoaglin, D. C., Mosteller, Frederick & Tukey, J.W. (1985) Exploring Data Tables, Trends, and Shapes. New York: John Wiley.

        If n1 = 0 Or n2 = 0 Then Return 0

        ' Returning early on equal proportions also avoids 0/0 when both are 0 or both are 1.
        If p1 = p2 Then Return 0

        'probability of attribute across both samples
        Dim P As Double = (p1 * n1 + p2 * n2) / (n1 + n2)

        'the denominator of the z score:
        Dim SE As Double = Math.Sqrt(P * (1 - P) * (1 / n1 + 1 / n2))

        'return Z:
        Return (p1 - p2) / SE

    End Function
    ''' <summary>
    ''' The cells form a 2x2 table with Ao and Bo on the first row and Co and Do on the second.
    ''' Expected counts are row total × column total / N. Example: 10, 20, 30, 40 give expected
    ''' counts of 12, 18, 28 and 42. All are at least 5, so the uncorrected value ≈ 0.794 is
    ''' returned.
    ''' </summary>
    Public Function f_ChiSq1(ByRef iAo As Int32, ByRef iBo As Int32, ByRef iCo As Int32, ByRef iDo As Int32) As Single

        '2x2 Chi-squared corrected for expected values under 5 using Yate's continuity correction
        'Yates, F. (1934). "Contingency table involving small numbers and the χ2 test". Supp. to Journal of the Royal Statistical Society 1 (2): 217–235. doi:10.2307/2983604.

        Dim Ao As Single = iAo 'for rat cancer study, rat with tumor;
        Dim Bo As Single = iBo 'for all other studies, with attribute;
        Dim Co As Single = iCo 'for rat cancer study, rat without tumor;
        Dim [Do] As Single = iDo 'for all studies, without attribute.

        Dim N As Single = iAo + iBo + iCo + iDo 'total number in study

        Dim Ae As Single = (Ao + Bo) * (Ao + Co) / N
        Dim Be As Single = (Ao + Bo) * (Bo + [Do]) / N
        Dim Ce As Single = (Co + [Do]) * (Ao + Co) / N
        Dim De As Single = (Co + [Do]) * (Bo + [Do]) / N

        ' An empty row or column makes an expected count zero; returning 0 keeps the divisions
        ' below finite.
        If Ae = 0 Then Return 0
        If Be = 0 Then Return 0
        If Ce = 0 Then Return 0
        If De = 0 Then Return 0

        'Yates's continuity correction:
        Dim fYatesCorrection As Single
        ' One small expected cell switches the correction on for all four cells. fYatesCorrection
        ' only acts as a flag; the amount subtracted is always the literal 0.5.
        If Ae < 5 Then fYatesCorrection = 0.5
        If Be < 5 Then fYatesCorrection = 0.5
        If Ce < 5 Then fYatesCorrection = 0.5
        If De < 5 Then fYatesCorrection = 0.5

        If fYatesCorrection > 0 Then
            ' Abs is taken before subtracting 0.5, so a cell whose observed and expected counts
            ' differ by less than 0.5 still adds a positive term.
            Return (Math.Abs(Ae - Ao) - 0.5) ^ 2 / Ae + _
                   (Math.Abs(Be - Bo) - 0.5) ^ 2 / Be + _
                   (Math.Abs(Ce - Co) - 0.5) ^ 2 / Ce + _
                   (Math.Abs(De - [Do]) - 0.5) ^ 2 / De
        Else
            Return (Ae - Ao) ^ 2 / Ae + _
                   (Be - Bo) ^ 2 / Be + _
                   (Ce - Co) ^ 2 / Ce + _
                   (De - [Do]) ^ 2 / De
        End If

    End Function

    ''' <summary>
    ''' Alpha is divided by (iNumberOfTests + 1 − iRankOfTest), so the strictest threshold falls on
    ''' rank 1. With 10 tests, rank 1 needs p &lt; 0.005 for one star, while rank 10 needs p &lt;
    ''' 0.05.
    ''' </summary>
    Public Function s_ChiSquareSignificanceStarsBenjaminiHochberg(fChiSquareValue As Double, iDegreesOfFredom As Int32, iNumberOfTests As Int32, iRankOfTest As Int32) As String

        ' A rank beyond the number of tests gets no stars, and so does a negative test count.
        If iNumberOfTests < 0 OrElse iRankOfTest > iNumberOfTests Then Return ""

        Dim p As Double = f_ChiSquarePApprox(iDegreesOfFredom, fChiSquareValue)

        If iRankOfTest > iNumberOfTests Then Return ""
        If p < 0.001 / (iNumberOfTests + 1 - iRankOfTest) Then Return "***"
        If p < 0.01 / (iNumberOfTests + 1 - iRankOfTest) Then Return "**"
        If p < 0.05 / (iNumberOfTests + 1 - iRankOfTest) Then Return "*"

        Return ""

    End Function
    ''' <summary>
    ''' Returns the upper-tail p-value of a chi-square statistic. A negative statistic, or fewer
    ''' than 1 degree of freedom, returns 0, which is the same value an extremely significant result
    ''' would give.
    ''' </summary>
    Public Function f_ChiSquarePApprox(ByVal iDegreesOfFreedom As Int32, ByVal fChiSquareValue As Double) As Double

        If fChiSquareValue < 0 OrElse iDegreesOfFreedom < 1 Then Return 0

        If iDegreesOfFreedom = 1 Then
            ' For 1 degree of freedom above 55, the p-value comes from fixed bands instead of the
            ' series. The result is a step function in this range: every statistic in a band gets
            ' the same p.
            If fChiSquareValue > 55 Then
                If fChiSquareValue < 60 Then Return 9.486E-15
                If fChiSquareValue < 70 Then Return 5.93E-17
                If fChiSquareValue < 80 Then Return 3.744E-19
                If fChiSquareValue < 90 Then Return 2.382E-21
                If fChiSquareValue < 100 Then Return 1.524E-23
                If fChiSquareValue < 150 Then Return 1.734E-34
                If fChiSquareValue < 200 Then Return 2.088E-45
                If fChiSquareValue < 300 Then Return 3.294E-67
                If fChiSquareValue < 400 Then Return 5.507E-89
                If fChiSquareValue < 500 Then Return 9.505E-111
                If fChiSquareValue < 600 Then Return 1.674E-132
                If fChiSquareValue < 700 Then Return 2.99E-154
                If fChiSquareValue < 800 Then Return 5.396E-176
                If fChiSquareValue < 900 Then Return 9.813E-198
                Return 1.796E-219
            End If
        End If

        Dim A As Double = iDegreesOfFreedom * 0.5
        Dim X As Double = fChiSquareValue * 0.5

        ' With 2 degrees of freedom the tail is exactly e^(−x/2), so the series is skipped.
        If iDegreesOfFreedom = 2 Then Return Math.Exp(-X)

        Dim PA As Double, PS As Double
        ' For other degrees of freedom this is the regularized upper gamma Q(k/2, x/2) = 1 − γ/Γ.
        ' It is taken in logs so that large arguments do not overflow before the division.
        Dim fLogIncompleteGammaFuncX As Double = f_LogIncompleteGammaFunction(A, X)
        PA = f_LogGamma(A)
        PS = 1 - Math.Exp(fLogIncompleteGammaFuncX - PA)
        Return PS

    End Function

    ''' <summary>
    ''' Returns the smallest frequency that, placed entirely in the smaller split and absent from
    ''' the larger, makes twitter.f_ChiSq exceed 3.841, the 1-degree-of-freedom value for p = 0.05.
    ''' If no frequency up to the smaller split's size reaches it, iTotalTexts is returned as a
    ''' marker.
    ''' </summary>
    Public Function i_ChisquaredMinimumFrequencyForPotentiallySignificantResult(ByVal iTotalTexts As Int32, ByVal iSplit1Size As Int32, ByVal bUseYatesCorrection As Boolean) As Int32

        'to calculate a Chi-squared by hand we need a minimum frequency.in by
        'above we always take the smallest group
        Dim iSplit2Size As Int32 = iTotalTexts - iSplit1Size

        ' Makes iSplit1Size the smaller group. It is ByVal, so the swap stays local.
        If iSplit2Size < iSplit1Size Then 'just in case split 2 is the smallest group
            iSplit1Size = iSplit2Size
            iSplit2Size = iTotalTexts - iSplit1Size
        End If

        Dim iMinFreq As Int32
        For iMinFreq = 1 To iSplit1Size
            If twitter.f_ChiSq(iMinFreq, 0, iSplit1Size - iMinFreq, iSplit2Size, False, bUseYatesCorrection) > 3.841 Then
                Return iMinFreq
            End If
        Next

        Return iTotalTexts

    End Function

    ''' <summary>
    ''' Returns the log of the lower incomplete gamma γ(s, z), using the series z^s e^(−z)/s × Σ z^k
    ''' / ((s+1)…(s+k)). fOven is the log of the prefactor. A negative fZ returns 0.
    ''' </summary>
    Public Function f_LogIncompleteGammaFunction(ByVal fS As Double, ByVal fZ As Double) As Double

        If fZ < 0 Then Return 0

        Dim fOven As Double = Math.Log(fZ) * fS - fZ - Math.Log(fS)

        Dim fIfgKM As Double = f_IgfKM_log(fS, fZ)

        Return Math.Log(fIfgKM) + fOven

    End Function

    ''' <summary>
    ''' Sums 1 + z/(s+1) + z²/((s+1)(s+2)) + …. Each term is built in logs as k·ln z − Σ ln(s+j), so
    ''' neither z^k nor the product can overflow on its own. fS is ByVal, so stepping it here does
    ''' not affect the caller.
    ''' </summary>
    Private Function f_IgfKM_log(ByVal fS As Double, ByVal fZ As Double) As Double

        Dim ITMAX As Int32 = 199 + CInt(Math.Min(2 * fZ, Int32.MaxValue - 199))

        Dim fCumSum As Double = 1
        Dim fSum As Double = 0

        Dim LogZ As Double = Math.Log(fZ)
        Dim KahanFix As Double = 0

        Dim Oldval As Double = -1

        Dim I As Int32, V As Double

        For I = 0 To ITMAX

            fSum += LogZ
            fS += 1

            KahanFix += Math.Log(fS)

            V = Math.Exp(fSum - KahanFix)

            ' If a term overflows, the partial sum is returned as it stands. The loop also stops
            ' after a number of terms that grows with fZ.
            If Double.IsInfinity(V) Then
                Return fCumSum
            End If

            fCumSum += V

            ' The loop stops once adding a term no longer changes the Double sum, meaning the
            ' series has converged to machine precision.
            If fCumSum = Oldval Then
                Return fCumSum
            End If

            Oldval = fCumSum

        Next

        Return fCumSum

    End Function

    ''' <summary>
    ''' This is Spouge's approximation with a = 11: Γ(x+1) ≈ (x+11)^(x+½) e^(−(x+11)) [√(2π) + Σ
    ''' c_k/(x+k)]. The final −ln x in Oven turns Γ(x+1) into Γ(x). fN is ByRef but is only copied
    ''' into X, so the caller's value is not changed.
    ''' </summary>
    Public Function f_LogGamma(ByRef fN As Double) As Double

        Dim Oven As Double
        Dim I As Int32, Z As Double
        Dim Sum As Double, X As Double, fDivisor As Double

        X = fN
        Oven = Math.Log(X + 11) * (X + 0.5) - (X + 11) - Math.Log(X)

        fDivisor = 1.0
        ' This is √(2π), the constant term of the sum.
        Sum = 2.5066282746310007
        For I = 1 To 10
            X += 1
            ' Each term is c_k = (−1)^(k−1) (11−k)^(k−½) e^(11−k) / (k−1)!. fDivisor carries the
            ' alternating factorial: 1, −1, 2, −6, …
            Z = (11 - I) ^ (I - 0.5#)
            Z *= Math.Exp(11 - I)
            Z /= fDivisor
            Sum += Z / X
            fDivisor *= -I
        Next I

        Return Math.Log(Sum) + Oven

    End Function


    ''' <summary>
    ''' Correlates iArr1(iArr1First..iArr1Last) with an equally long window of iArr2 that may start
    ''' elsewhere. iAdjust shifts the second index, so windows 1..5 and 3..7 pair element 1 with
    ''' element 3. Returns 0 if either window has zero variance, and 0 with a message box if the
    ''' lengths differ.
    ''' </summary>
    Public Function f_PearsonCorrelation(ByRef iArr1() As Int32, ByVal iArr1First As Int32, ByVal iArr1Last As Int32, ByVal iArr2() As Int32, ByVal iArr2First As Int32, ByVal iArr2Last As Int32) As Double

        Dim I As Int32 'loop

        Dim iAdjust As Int32 'to compare arr2 with arr1 when not starting at / or finishing at same position

        'calculate means
        Dim fMean1 As Double = f_SampleMean(iArr1, iArr1First, iArr1Last)
        Dim fMean2 As Double = f_SampleMean(iArr2, iArr2First, iArr2Last)

        If Not (iArr2Last - iArr2First) = (iArr1Last - iArr1First) Then
            MsgBox("Fatal error, unequal column lengths for correlation", , "f_Correlation")
            Return 0
        End If

        iAdjust = iArr2First - iArr1First

        'numerator
        Dim fNumerator, fDenom1, fDenom2 As Double
        For I = iArr1First To iArr1Last
            fNumerator += (iArr1(I) - fMean1) * (iArr2(I + iAdjust) - fMean2)
        Next I

        'denominator
        For I = iArr1First To iArr1Last
            fDenom1 += (iArr1(I) - fMean1) ^ 2
        Next I

        For I = iArr2First To iArr2Last
            fDenom2 += (iArr2(I) - fMean2) ^ 2
        Next I

        If fDenom1 = 0 OrElse fDenom2 = 0 Then Return 0

        Return fNumerator / Math.Sqrt(fDenom1) / Math.Sqrt(fDenom2)


    End Function
    ''' <summary>
    ''' Double version of the routine above, with the same window, offset and zero-variance rules.
    ''' </summary>
    Public Function f_PearsonCorrelation(ByRef fArr1() As Double, ByVal iArr1First As Int32, ByVal iArr1Last As Int32, ByVal fArr2() As Double, ByVal iArr2First As Int32, ByVal iArr2Last As Int32) As Double

        Dim I As Int32 'loop

        Dim iAdjust As Int32 'to compare arr2 with arr1 when not starting at / or finishing at same position

        'calculate means
        Dim fMean1 As Double = f_SampleMean(fArr1, iArr1First, iArr1Last)
        Dim fMean2 As Double = f_SampleMean(fArr2, iArr2First, iArr2Last)

        If Not (iArr2Last - iArr2First) = (iArr1Last - iArr1First) Then
            MsgBox("Fatal error, unequal column lengths for correlation", , "f_Correlation")
            Return 0
        End If

        iAdjust = iArr2First - iArr1First

        'numerator
        Dim fNumerator, fDenom1, fDenom2 As Double
        For I = iArr1First To iArr1Last
            fNumerator += (fArr1(I) - fMean1) * (fArr2(I + iAdjust) - fMean2)
        Next I

        'denominator
        For I = iArr1First To iArr1Last
            fDenom1 += (fArr1(I) - fMean1) ^ 2
        Next I

        For I = iArr2First To iArr2Last
            fDenom2 += (fArr2(I) - fMean2) ^ 2
        Next I

        If fDenom1 = 0 OrElse fDenom2 = 0 Then Return 0

        Return fNumerator / Math.Sqrt(fDenom1) / Math.Sqrt(fDenom2)

    End Function
    ''' <summary>
    ''' Uses pairwise deletion: a row is kept only if neither column holds iMissingValue, and the
    ''' kept pairs are then ranked and correlated. Arrays are indexed (column, row) with rows
    ''' 1..iArrCount. Returns −2, outside −1..1, when fewer than 2 rows are given or survive.
    ''' </summary>
    Public Function f_SpearmanCorrelation(ByRef iArr1(,) As Int32, ByVal iFirstCol1 As Int32, ByRef iArr2(,) As Int32, ByVal iFirstCol2 As Int32, ByVal iArrCount As Int32, ByVal iMissingValue As Int32) As Double
        'correlates (and ranks) column iFirstCol1 of iArr1 with iFirstCol2 of iArr2
        'recall: r = SAB/(SumSq(A)*SumSq(B))^0.5 [Pearson linear correlation coefficient]
        'PEARSON LINEAR CORRELATION COEFFICIENT: r = SAB/(SumSq(A)*SumSq(B))^0.5
        'SPEARMAN RANK CORRELATION COEFFICIENT: r = 1 - 6Dsq/(n^3-n)

        '*************or*****************
        'SPEARMAN RANK CORRELATION COEFFICIENT:
        'xr = the rank for x
        'yr = the rank for y
        'r = SSxryr/(SSxrSSyr)^1/2 where SS = sample variance

        'first get values which are not missing for both variables 1 and 2:
        If iArrCount < 2 Then Return -2

        Dim iRealArrCount As Int32
        Dim iValidArr1(iArrCount) As Int32
        Dim iValidArr2(iArrCount) As Int32
        Dim I As Int32
        For I = 1 To iArrCount
            If Not iArr1(iFirstCol1, I) = iMissingValue Then
                If Not iArr2(iFirstCol2, I) = iMissingValue Then
                    iRealArrCount += 1
                    iValidArr1(iRealArrCount) = iArr1(iFirstCol1, I)
                    iValidArr2(iRealArrCount) = iArr2(iFirstCol2, I)
                End If
            End If
        Next I

        f_SpearmanCorrelation = f_SpearmanCorrelation(iValidArr1, iValidArr2, iRealArrCount)

    End Function
    ''' <summary>
    ''' Spearman is computed as Pearson on tie-averaged ranks, which stays exact with ties, unlike
    ''' the 1 − 6Σd²/(n³−n) shortcut.
    ''' </summary>
    Public Function f_SpearmanCorrelation(ByRef iArr1() As Int32, ByRef iArr2() As Int32, ByVal iArrCount As Int32, ByVal iMissingValue As Int32) As Double
        'RECALL: r = SAB/(SumSq(A)*SumSq(B))^0.5 [Pearson linear correlation coefficient]

        'first get values wich are not missing for both variables 1 and 2:
        If iArrCount < 2 Then Return -2

        Dim iRealArrCount As Int32
        Dim iValidArr1(iArrCount) As Int32
        Dim iValidArr2(iArrCount) As Int32
        Dim I As Int32
        For I = 1 To iArrCount
            If Not iArr1(I) = iMissingValue Then
                If Not iArr2(I) = iMissingValue Then
                    iRealArrCount += 1
                    iValidArr1(iRealArrCount) = iArr1(I)
                    iValidArr2(iRealArrCount) = iArr2(I)
                End If
            End If
        Next I

        ' Checked again because missing values can leave fewer than 2 pairs even when iArrCount is
        ' large.
        If iRealArrCount < 2 Then Return -2

        Dim fRanks1(iRealArrCount) As Double, fRanks2(iRealArrCount) As Double

        RankIntegers(iValidArr1, iRealArrCount, fRanks1)
        RankIntegers(iValidArr2, iRealArrCount, fRanks2)

        Return f_PearsonCorrelation(fRanks1, 1, iRealArrCount, fRanks2, 1, iRealArrCount)

    End Function
    ''' <summary>
    ''' There is no missing-value filtering here: every element 1..iArrCount is ranked. −2 signals
    ''' fewer than 2 elements.
    ''' </summary>
    Public Function f_SpearmanCorrelation(ByRef iArr1() As Int32, ByRef iArr2() As Int32, ByVal iArrCount As Int32) As Double
        'RECALL: r = SAB/(SumSq(A)*SumSq(B))^0.5 [Pearson linear correlation coefficient]

        If iArrCount < 2 Then Return -2

        Dim fRanks1(iArrCount) As Double, fRanks2(iArrCount) As Double

        RankIntegers(iArr1, iArrCount, fRanks1)
        RankIntegers(iArr2, iArrCount, fRanks2)

        Return f_PearsonCorrelation(fRanks1, 1, iArrCount, fRanks2, 1, iArrCount)

    End Function
    Public Function f_SpearmanCorrelation(ByRef fArr1() As Double, ByRef fArr2() As Double, ByVal iArrCount As Int32) As Double
        'RECALL: r = SAB/(SumSq(A)*SumSq(B))^0.5 [Pearson linear correlation coefficient]

        If iArrCount < 2 Then Return -2

        Dim fRanks1(iArrCount) As Double, fRanks2(iArrCount) As Double

        RankDouble(fArr1, iArrCount, fRanks1)
        RankDouble(fArr2, iArrCount, fRanks2)

        Return f_PearsonCorrelation(fRanks1, 1, iArrCount, fRanks2, 1, iArrCount)

    End Function
    ''' <summary>
    ''' Missing values are matched by exact Double equality. NaN never equals itself, so it cannot
    ''' serve as the marker.
    ''' </summary>
    Public Function f_SpearmanCorrelation(ByRef fArr1() As Double, ByRef fArr2() As Double, ByVal iArrCount As Int32, ByVal fMissingValue As Double) As Double
        'RECALL: r = SAB/(SumSq(A)*SumSq(B))^0.5 [Pearson linear correlation coefficient]

        'first get values wich are not missing for both variables 1 and 2:
        If iArrCount < 2 Then Return -2

        Dim iRealArrCount As Int32
        Dim fValidArr1(iArrCount) As Double
        Dim fValidArr2(iArrCount) As Double
        Dim I As Int32
        For I = 1 To iArrCount
            If Not fArr1(I) = fMissingValue Then
                If Not fArr2(I) = fMissingValue Then
                    iRealArrCount += 1
                    fValidArr1(iRealArrCount) = fArr1(I)
                    fValidArr2(iRealArrCount) = fArr2(I)
                End If
            End If
        Next I

        If iRealArrCount < 2 Then Return -2

        Dim fRanks1(iRealArrCount) As Double, fRanks2(iRealArrCount) As Double

        RankDouble(fValidArr1, iRealArrCount, fRanks1)
        RankDouble(fValidArr2, iRealArrCount, fRanks2)

        Return f_PearsonCorrelation(fRanks1, 1, iRealArrCount, fRanks2, 1, iRealArrCount)

    End Function
    Public Function f_SpearmanCorrelation(ByRef fArr1(,) As Double, ByVal iFirstCol1 As Int32, ByRef fArr2(,) As Double, ByVal iFirstCol2 As Int32, ByVal iArrCount As Int32, ByVal fMissingValue As Double) As Double
        'correlates (and ranks) column iFirstCol1 of iArr1 with iFirstCol2 of iArr2
        'recall: r = SAB/(SumSq(A)*SumSq(B))^0.5 [Pearson linear correlation coefficient]
        'PEARSON LINEAR CORRELATION COEFFICIENT: r = SAB/(SumSq(A)*SumSq(B))^0.5
        'SPEARMAN RANK CORRELATION COEFFICIENT: r = 1 - 6Dsq/(n^3-n)

        '*************or*****************
        'SPEARMAN RANK CORRELATION COEFFICIENT:
        'xr = the rank for x
        'yr = the rank for y
        'r = SSxryr/(SSxrSSyr)^1/2 where SS = sample variance

        'first get values which are not missing for both variables 1 and 2:
        If iArrCount < 2 Then Return -2

        Dim iRealArrCount As Int32
        Dim fValidArr1(iArrCount) As Double
        Dim fValidArr2(iArrCount) As Double
        Dim I As Int32
        For I = 1 To iArrCount
            If Not fArr1(iFirstCol1, I) = fMissingValue Then
                If Not fArr2(iFirstCol2, I) = fMissingValue Then
                    iRealArrCount += 1
                    fValidArr1(iRealArrCount) = fArr1(iFirstCol1, I)
                    fValidArr2(iRealArrCount) = fArr2(iFirstCol2, I)
                End If
            End If
        Next I

        Return f_SpearmanCorrelation(fValidArr1, fValidArr2, iRealArrCount)

    End Function

    ''' <summary>
    ''' Pairs x(t) with x(t + iLag) inside the window: first 1, last 10 and lag 3 correlate 1..7
    ''' with 4..10. Each stretch gets its own mean, so this is the Pearson correlation of the two
    ''' overlapping stretches. Lags of at least last − first return 0.
    ''' </summary>
    Public Function f_AutoCorrelation(ByRef iArr() As Int32, ByVal iArrFirst As Int32, ByVal iArrLast As Int32, ByVal iLag As Int32) As Double

        'correlation of a vector with itself + lag.
        'Note that this does not sum to zero at lag = 0
        If iLag >= (iArrLast - iArrFirst) Then Return 0
        Return f_PearsonCorrelation(iArr, iArrFirst, iArrLast - iLag, iArr, iArrFirst + iLag, iArrLast)

    End Function

    ''' <summary>
    ''' Mean over the inclusive range. The first element seeds the sum, so at least one element is
    ''' assumed.
    ''' </summary>
    Public Function f_SampleMean(ByRef fArr() As Double, ByVal iArrFirst As Int32, ByVal iArrLast As Int32) As Double
        Dim I As Int32
        f_SampleMean = fArr(iArrFirst)
        For I = iArrFirst + 1 To iArrLast
            f_SampleMean += fArr(I)
        Next I
        Return f_SampleMean / (iArrLast - iArrFirst + 1)
    End Function
    ''' <summary>
    ''' Geometric mean of (x + 1), minus 1, which lets zeros in. Example: 0 and 3 give logs 0 and
    ''' 1.386, an average of 0.693, and e^0.693 − 1 = 1. Math.Log does not throw for values of −1 or
    ''' less; it returns −∞ or NaN, so such inputs give −1 or NaN without reaching the Catch.
    ''' </summary>
    Public Function f_GeometricMean1(ByRef fArr() As Double, ByVal iArrFirst As Int32, ByVal iArrLast As Int32) As Double

        '1 is added to every value before transforming, and 1 is subtracted from the returned geo mean
        Try

            Dim I As Int32

            f_GeometricMean1 = Math.Log(fArr(iArrFirst) + 1)

            For I = iArrFirst + 1 To iArrLast
                f_GeometricMean1 = f_GeometricMean1 + Math.Log(fArr(I) + 1)
            Next I
            Return Math.Exp(f_GeometricMean1 / (iArrLast - iArrFirst + 1)) - 1

        Catch ex As Exception

            Return -1 '(negative gm is impossible) - negative signals fault

        End Try

    End Function
    ''' <summary>
    ''' Sample SD with divisor n − 1, which for the inclusive range is last − first. Example: 2, 4,
    ''' 6 with mean 4 give squares 4 + 0 + 4 = 8, 8/2 = 4, SD = 2. A single element returns 0, which
    ''' collapses the callers' intervals onto the mean.
    ''' </summary>
    Public Function f_SampleStandardDeviation(ByRef fArr() As Double, ByRef fMean As Double, ByVal iArrFirst As Int32, ByVal iArrLast As Int32) As Double

        'Division by iArrLast - iArrFirst reprsents the fact that MEAN has been calculated first and is the EXPECTED value
        'that is used to calculate STANDARD DEVIATION. (Here we divide by degrees of freedom.)

        Dim I As Int32
        If iArrLast <= iArrFirst Then Return 0
        f_SampleStandardDeviation = (fArr(iArrFirst) - fMean) ^ 2
        For I = iArrFirst + 1 To iArrLast
            f_SampleStandardDeviation = f_SampleStandardDeviation + (fArr(I) - fMean) ^ 2
        Next I
        Return Math.Sqrt(f_SampleStandardDeviation / (iArrLast - iArrFirst))

    End Function
    ''' <summary>
    ''' The third central moment averaged over n, divided by the cube of the SD passed in. Fewer
    ''' than 2 elements return 0; a non-positive SD returns NaN.
    ''' </summary>
    Public Function f_SampleSkewness(ByRef fArr() As Double, ByRef fMean As Double, ByRef fStandardDeviation As Double, ByVal iArrFirst As Int32, ByVal iArrLast As Int32) As Double
        'Fisher's moment coefficient of skewness

        Dim I As Int32
        If iArrLast <= iArrFirst Then Return 0
        If fStandardDeviation <= 0 Then Return Double.NaN

        f_SampleSkewness = (fArr(iArrFirst) - fMean) ^ 3
        For I = iArrFirst + 1 To iArrLast
            f_SampleSkewness += (fArr(I) - fMean) ^ 3
        Next I
        f_SampleSkewness /= (iArrLast - iArrFirst + 1)
        Return f_SampleSkewness / (fStandardDeviation ^ 3)

    End Function
    ''' <summary>
    ''' The fourth central moment averaged over n, divided by SD^4 × ((n − 1)/n)². Fewer than 2
    ''' elements give 0, and a zero SD gives NaN.
    ''' </summary>
    Public Function f_SampleKurtosis(ByRef fArr() As Double, ByRef fMean As Double, ByRef fStandardDeviation As Double, ByVal iArrFirst As Int32, ByVal iArrLast As Int32) As Double

        Dim I As Int32, [iN] As Int32

        If iArrLast <= iArrFirst Then Return 0
        If fStandardDeviation <= 0 Then Return Double.NaN 'alternatively return 0

        [iN] = iArrLast - iArrFirst + 1
        f_SampleKurtosis = (fArr(iArrFirst) - fMean) ^ 4
        For I = iArrFirst + 1 To iArrLast
            f_SampleKurtosis += (fArr(I) - fMean) ^ 4
        Next I
        f_SampleKurtosis /= [iN]
        Return f_SampleKurtosis / ((fStandardDeviation ^ 4) * ((([iN] - 1) / [iN]) ^ 2))

    End Function
    ''' <summary>
    ''' The early −3 matches the 0 that f_SampleKurtosis returns for fewer than 2 elements.
    ''' </summary>
    Public Function f_SampleKurtosisExcess(ByRef fArr() As Double, ByRef fMean As Double, ByRef fStandardDeviation As Double, ByVal iArrFirst As Int32, ByVal iArrLast As Int32) As Double

        If iArrLast <= iArrFirst Then Return -3
        If fStandardDeviation <= 0 Then Return Double.NaN 'alternatively return -3

        Return f_SampleKurtosis(fArr, fMean, fStandardDeviation, iArrFirst, iArrLast) - 3

    End Function

    Public Function f_SampleMean(ByRef iArr() As Int32, ByVal iArrFirst As Int32, ByVal iArrLast As Int32) As Double

        Dim I As Int32
        f_SampleMean += iArr(iArrFirst)
        For I = iArrFirst + 1 To iArrLast
            f_SampleMean += iArr(I)
        Next I
        Return f_SampleMean / (iArrLast - iArrFirst + 1)
    End Function

    ''' <summary>
    ''' Unlike most routines here, this reads the whole 0-based array. Values are copied to Doubles
    ''' before sorting, so the caller's array keeps its order. An empty array or Nothing returns 0,
    ''' the same as a genuine median of 0.
    ''' </summary>
    Public Function f_SampleMedian(ByRef iNumber() As Int32) As Double
        'gets the sample median from unsorted integers
        ' ------------------------- check for data
        If iNumber Is Nothing OrElse UBound(iNumber) < 0 Then Return 0 'function failed

        Dim numbers(UBound(iNumber)) As Double
        Dim I As Int32
        For I = 0 To UBound(iNumber)
            numbers(I) = iNumber(I)
        Next I
        QuickSortNumbers(numbers, 0, UBound(iNumber))
        ' UBound/2 is whole when the count is odd. Five values (UBound 4) give position 2; four
        ' values (UBound 3) give 1.5, so positions 1 and 2 are averaged.
        Dim dPos As Double = UBound(iNumber) / 2
        Dim iPos As Int32 = Int(dPos)

        If iPos = dPos Then
            ' ------------------------------ median is a point in data set
            f_SampleMedian = numbers(iPos)
        Else
            '-------------------------------------------- median is between center points
            f_SampleMedian = (numbers(iPos) + numbers(iPos + 1)) / 2
        End If
    End Function

    ''' <summary>
    ''' Reads one number per line and writes value&lt;TAB&gt;frequency in order of first appearance,
    ''' unsorted. Val takes the leading numeric part, so text lines count as 0. Assigning to Int32
    ''' rounds fractions, with halves going to even. Lookup is a linear scan, so time grows with
    ''' lines × distinct values.
    ''' </summary>
    Public Sub iMakeFrequencyTableOfListOfNumbers(ByVal sSourceFile As String, ByVal sTargetFile As String)

        Dim sr As StreamReader 'to read from file
        Dim sw As StreamWriter 'to write to file

        Dim iArraySize As Int32 = 10000
        Dim iValue(iArraySize) As Int32
        Dim iFreq(iArraySize) As Int32
        Dim iValuesFound As Int32

        Dim s As String
        Dim iNumber As Int32
        Dim I As Int32

        Try
            sr = New StreamReader(sSourceFile)
            s = sr.ReadLine
            Do Until s Is Nothing

                If Not s = "" Then
                    iNumber = Val(s)
                    For I = 1 To iValuesFound
                        If iValue(I) = iNumber Then
                            iFreq(I) += 1
                            GoTo NextLine
                        End If
                    Next I
                    ' -------------------------------- value not already found
                    If iValuesFound = iArraySize Then
                        ' Doubling the capacity keeps the number of ReDim Preserve calls small.
                        iArraySize = iArraySize * 2
                        ReDim Preserve iValue(iArraySize), iFreq(iArraySize)
                    End If
                    iValuesFound += 1
                    iValue(iValuesFound) = iNumber
                    iFreq(iValuesFound) = 1
                End If

NextLine:
                s = sr.ReadLine
            Loop 'for each line of file
            sr.Close()
        Catch ex As Exception
            ' End stops the whole application, not just this sub, and the target file is not
            ' written.
            MsgBox("Error " & ex.Message)
            End
        End Try


        'dump arrays
        sw = New StreamWriter(sTargetFile)
        For I = 1 To iValuesFound
            sw.WriteLine(iValue(I) & vbTab & iFreq(I))
        Next I
        sw.Close()
    End Sub

    ''' <summary>
    ''' Writes the table in order of first appearance under a header of sDataType and "Freq". The
    ''' arrays are sized by iNumbersCount, so the distinct values always fit.
    ''' </summary>
    Public Sub PrintFrequencyTableOfListOfNumbers(ByRef iNumbers() As Int32, ByVal iNumbersCount As Int32, ByRef sTargetFile As String, Optional ByRef sDataType As String = "Number")

        Dim iData(iNumbersCount) As Int32
        Dim iFreq(iNumbersCount) As Int32
        Dim iValue As Int32
        Dim iValuesFound As Int32
        Dim I As Int32, J As Int32
        Dim sw As StreamWriter 'to write to file

        For J = 1 To iNumbersCount
            iValue = iNumbers(J)
            For I = 1 To iValuesFound
                If iData(I) = iValue Then
                    iFreq(I) += 1
                    GoTo NextLine
                End If
            Next I
            ' -------------------------------- value not already found
            iValuesFound += 1
            iData(iValuesFound) = iValue
            iFreq(iValuesFound) = 1
NextLine:
        Next J

        sw = New StreamWriter(sTargetFile)
        sw.WriteLine(sDataType & vbTab & "Freq")
        For I = 1 To iValuesFound
            sw.WriteLine(iData(I) & vbTab & iFreq(I))
        Next I
        sw.Close()

    End Sub
    ''' <summary>
    ''' Same counting as above, but rows are written sorted by value through an index, under a fixed
    ''' "Number" header.
    ''' </summary>
    Public Sub PrintFrequencyTableOfListOfNumbers(ByRef iNumbers() As Int32, ByVal iNumbersCount As Int32, ByRef swOutput As StreamWriter)

        Dim iData(iNumbersCount) As Int32
        Dim iFreq(iNumbersCount) As Int32
        Dim iValue As Int32
        Dim iValuesFound As Int32
        Dim I As Int32, J As Int32

        'first make a frequency table
        For J = 1 To iNumbersCount

            iValue = iNumbers(J)

            For I = 1 To iValuesFound
                If iData(I) = iValue Then
                    iFreq(I) += 1
                    GoTo NextLine
                End If
            Next I
            ' -------------------------------- value not already found
            iValuesFound += 1
            iData(iValuesFound) = iValue
            iFreq(iValuesFound) = 1

NextLine:

        Next J

        'then sort the table
        Dim iRank(iValuesFound) As Int32
        For I = 1 To iValuesFound
            iRank(I) = I
        Next I
        Sort.QuickSortNumbersViaIndex(iData, iRank, 1, iValuesFound)

        swOutput.WriteLine("Number" & vbTab & "Freq")
        For I = 1 To iValuesFound
            swOutput.WriteLine(iData(iRank(I)) & vbTab & iFreq(iRank(I)))
        Next I

    End Sub

    ''' <summary>
    ''' iNumber is not reordered; only the index array is sorted. fRanks is replaced only if it is
    ''' Nothing or too short, so elements of a longer caller array beyond iLastNumber keep their old
    ''' contents. Both arrays are 1-based.
    ''' </summary>
    Public Sub RankIntegers(ByRef iNumber() As Int32, ByVal iLastNumber As Int32, ByRef fRanks() As Double)

        'takes unsorted numbers and returns the rank of each number:

        'e.g. for numbers 1,5,5,8,3,2,7,5,2,9

        '5 = 8
        '4 = 5.5
        '3 = 2
        '2 = 3.5
        '1 = 1
        '9 = 10
        '7 = 7
        '8 = 9
        '6 = 5.5
        '0 = 3.5

        'if there is one value tied with no other values then
        'it returns that value [e.g. with iNumber 1,5,5,8 ... the 1 returns 1, the 8 returns 4 (not simply 3)]

        'if there are two or more values tied with no other values then
        'returns the average rank for that set [e.g. tied 5 and 5 in above sequence
        'would be ranked 2 and 3, so the 5s return 2.5]

        'if there are two or more sets of values tied with no other values
        'then each returns the average rank for that set, but the average
        'is one number higher than the previous set
        '[e.g. for numbers 1,5,7,7,7,8 returns 1,3,5,5,5,7]

        'N.B: calculates in place for integer, i.e. no tied results - these will be resolved
        'by the calling sub:

        'e.g. for numbers 1,5,5,8,3,2,7,5,2,9

        'answer would be given as
        '0 = 5
        '1 = 6
        '2 = 3
        '3 = 4
        '4 = 1
        '5 = 9
        '9 = 10
        '7 = 8
        '8 = 7
        '6 = 2


        Dim fRankSum As Double
        Dim iTieStartsAt As Int32

        Dim I As Int32 'pointer for iOrdered
        Dim J As Int32 'pointer for iRanks

        If iLastNumber < 1 Then Exit Sub

        'set fRanks()
        If fRanks Is Nothing OrElse UBound(fRanks) < iLastNumber Then
            ReDim fRanks(iLastNumber)
        End If

        Dim iOrdered(iLastNumber) As Int32

        'get an ordered array first
        For I = 1 To iLastNumber : iOrdered(I) = I : Next I
        Sort.QuickSortNumbersViaIndex(iNumber, iOrdered, 1, iLastNumber)

        'now copy to rank array and check for ties as we go

        'first value
        For I = 1 To iLastNumber
            fRanks(iOrdered(I)) = I
        Next I

        'now go through and check for ties as you go along
        iTieStartsAt = 1
        For I = 2 To iLastNumber
            ' A run of equal values is closed only when a different value appears, so a run ending
            ' at the last element is handled after the loop.
            If Not iNumber(iOrdered(I)) = iNumber(iOrdered(iTieStartsAt)) Then 'no tie this time
                If I - iTieStartsAt > 1 Then 'there was a tie: average all the ranks from iTieStartsAt to previous value of I
                    fRankSum = fRanks(iOrdered(iTieStartsAt))
                    For J = iTieStartsAt + 1 To I - 1
                        fRankSum += fRanks(iOrdered(J))
                    Next J
                    ' Example: three equal values at sorted positions 3, 4 and 5 each get (3 + 4 +
                    ' 5)/3 = 4.
                    fRankSum /= (I - iTieStartsAt) 'not (I - iTieStartsAt + 1) because I is no longer a bit of the tie, i.e. is one number higher than the tie number
                    'and make all the tied numbers equal to fRankSum:
                    For J = iTieStartsAt To I - 1
                        fRanks(iOrdered(J)) = fRankSum
                    Next J
                End If
                iTieStartsAt = I

            End If
        Next I

        'do it all again for the last tie if there was one
        If iLastNumber - iTieStartsAt > 0 Then 'there was a tie: average all the ranks from iTieStartsAt to previous value of I
            fRankSum = fRanks(iOrdered(iTieStartsAt))
            For J = iTieStartsAt + 1 To iLastNumber
                fRankSum += fRanks(iOrdered(J))
            Next J
            fRankSum /= (iLastNumber - iTieStartsAt + 1) '(extra +1 to adjust for last value in for loop)
            'and make all the tied numbers equal to fRankSum:
            For J = iTieStartsAt To iLastNumber
                fRanks(iOrdered(J)) = fRankSum
            Next J
        End If


    End Sub
    ''' <summary>
    ''' Same algorithm as RankIntegers. Ties need exact Double equality, so values differing only by
    ''' rounding get separate ranks.
    ''' </summary>
    Public Sub RankDouble(ByRef fNumber() As Double, ByVal iLastNumber As Int32, ByRef fRanks() As Double)

        'takes unsorted numbers and returns the rank of each number:

        'e.g. for numbers 1,5,5,8,3,2,7,5,2,9

        '5 = 8
        '4 = 5.5
        '3 = 2
        '2 = 3.5
        '1 = 1
        '9 = 10
        '7 = 7
        '8 = 9
        '6 = 5.5
        '0 = 3.5

        'if there is one value tied with no other values then
        'it returns that value [e.g. with iNumber 1,5,5,8 ... the 1 returns 1, the 8 returns 4 (not simply 3)]

        'if there are two or more values tied with no other values then
        'returns the average rank for that set [e.g. tied 5 and 5 in above sequence
        'would be ranked 2 and 3, so the 5s return 2.5]

        'if there are two or more sets of values tied with no other values
        'then each returns the average rank for that set, but the average
        'is one number higher than the previous set
        '[e.g. for numbers 1,5,7,7,7,8 returns 1,3,5,5,5,7]

        'calculates in place for integer, i.e. no tied results - these will be resolved
        'by the calling sub:

        'e.g. for numbers 1,5,5,8,3,2,7,5,2,9

        'answer would be given as
        '0 = 5
        '1 = 6
        '2 = 3
        '3 = 4
        '4 = 1
        '5 = 9
        '9 = 10
        '7 = 8
        '8 = 7
        '6 = 2

        'DOUBLE DIFFERS FROM INTEGER ONLY IN Sort.QuickSortNumbersViaIndex(ByRef iNumber() As Int32, ByRef iOrder() As Int32, ByVal iStart As Int32, ByVal iEnd As Int32) BEING DIFFERENT


        Dim fRankSum As Double
        Dim iTieStartsAt As Int32

        Dim I As Int32 'pointer for iOrdered
        Dim J As Int32 'pointer for iRanks

        If iLastNumber < 1 Then Exit Sub

        'set fRanks()
        If fRanks Is Nothing OrElse UBound(fRanks) < iLastNumber Then
            ReDim fRanks(iLastNumber)
        End If

        Dim iOrdered(iLastNumber) As Int32

        'get an ordered array first
        For I = 1 To iLastNumber : iOrdered(I) = I : Next I
        Sort.QuickSortDoubleViaIndex(fNumber, iOrdered, 1, iLastNumber)

        'now copy to rank array and check for ties as we go

        'first value
        For I = 1 To iLastNumber
            fRanks(iOrdered(I)) = I
        Next I

        'now go through and check for ties as you go along
        iTieStartsAt = 1
        For I = 2 To iLastNumber
            If Not fNumber(iOrdered(I)) = fNumber(iOrdered(iTieStartsAt)) Then 'no tie this time
                If I - iTieStartsAt > 1 Then 'there was a tie: average all the ranks from iTieStartsAt to previous value of I
                    fRankSum = fRanks(iOrdered(iTieStartsAt))
                    For J = iTieStartsAt + 1 To I - 1
                        fRankSum += fRanks(iOrdered(J))
                    Next J
                    fRankSum /= (I - iTieStartsAt) 'not (I - iTieStartsAt + 1) because I is no longer a bit of the tie, i.e. is one number higher than the tie number
                    'and make all the tied numbers equal to fRankSum:
                    For J = iTieStartsAt To I - 1
                        fRanks(iOrdered(J)) = fRankSum
                    Next J
                End If
                iTieStartsAt = I

            End If
        Next I

        'do it all again for the last tie if there was one
        If iLastNumber - iTieStartsAt > 0 Then 'there was a tie: average all the ranks from iTieStartsAt to previous value of I
            fRankSum = fRanks(iOrdered(iTieStartsAt))
            For J = iTieStartsAt + 1 To iLastNumber
                fRankSum += fRanks(iOrdered(J))
            Next J
            fRankSum /= (iLastNumber - iTieStartsAt + 1) '(extra +1 to adjust for last value in for loop)

            'and make all the tied numbers equal to fRankSum:
            For J = iTieStartsAt To iLastNumber
                fRanks(iOrdered(J)) = fRankSum
            Next J
        End If


    End Sub

    ''' <summary>
    ''' iNumberToRank is a position in iNumber, not a value. Ranks map onto 0..1 as (rank − 1)/(n −
    ''' 1): with 5 elements, rank 3 gives 0.5 and a tied rank of 2.5 gives 0.375. A single element
    ''' returns 0.5.
    ''' </summary>
    Public Function f_FractionalRank(ByRef iNumber() As Int32, ByVal iLastNumber As Int32, ByVal iNumberToRank As Int32) As Double


        If iLastNumber = 1 Then Return 0.5

        Dim fRanks(iLastNumber) As Double
        RankIntegers(iNumber, iLastNumber, fRanks)

        Return (fRanks(iNumberToRank) - 1) / (iLastNumber - 1)

    End Function
    ''' <summary>
    ''' Median of elements 1..iTotalNumbers, found through a sorted index; the input is not
    ''' reordered. (n + 1)/2 is whole for odd n. For four values it is 2.5, so positions 2 and 3 are
    ''' averaged.
    ''' </summary>
    Public Function f_Median(ByRef iUnsortedNumbers() As Int32, ByVal iTotalNumbers As Int32) As Single

        Dim iOrder(iTotalNumbers) As Int32
        Dim I As Int32, fMiddlePointer As Single

        For I = 1 To iTotalNumbers : iOrder(I) = I : Next I
        Call Sort.QuickSortNumbersViaIndex(iUnsortedNumbers, iOrder, 1, iTotalNumbers)

        fMiddlePointer = (iTotalNumbers + 1) / 2
        If fMiddlePointer = Int(fMiddlePointer) Then
            'odd no. of numbers
            Return iUnsortedNumbers(iOrder(Int(fMiddlePointer)))
        Else
            'even no. of numbers
            Return (iUnsortedNumbers(iOrder(Int(fMiddlePointer))) + iUnsortedNumbers(iOrder(Int(fMiddlePointer) + 1))) / 2
        End If

    End Function
    Public Function f_Median(ByRef fUnsortedNumbers() As Double, ByVal iTotalNumbers As Int32) As Double

        Dim iOrder(iTotalNumbers) As Int32
        Dim I As Int32, fMiddlePointer As Single

        For I = 1 To iTotalNumbers : iOrder(I) = I : Next I
        Call Sort.QuickSortDoubleViaIndex(fUnsortedNumbers, iOrder, 1, iTotalNumbers)

        fMiddlePointer = (iTotalNumbers + 1) / 2
        If fMiddlePointer = Int(fMiddlePointer) Then
            'odd no. of numbers
            Return fUnsortedNumbers(iOrder(Int(fMiddlePointer)))
        Else
            'even no. of numbers
            Return (fUnsortedNumbers(iOrder(Int(fMiddlePointer))) + fUnsortedNumbers(iOrder(Int(fMiddlePointer) + 1))) / 2
        End If

    End Function
    ''' <summary>
    ''' bSelected picks the rows to use; bInvert uses the unselected rows instead. The interval is
    ''' mean ± t(n−1, 0.05) × SD/√n. Example: n = 10, mean 5 and SD 2 give t = 2.26 and a half-width
    ''' ≈ 1.43, so the interval is 3.57 to 6.43. A single row gives SD 0, so both limits equal the
    ''' mean.
    ''' </summary>
    Public Sub ConfidenceIntervalSelected(ByRef fData1() As Double, ByRef bSelected() As Boolean, ByRef iSampleN1 As Int32, ByVal bInvert As Boolean, ByRef fMean As Double, ByRef fSD As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)

        Dim fSelectedDat(iSampleN1 + 1) As Double
        Dim I As Int32

        Dim fT As Double
        Dim [iN] As Int32

        'first loop to get the data into the fSelectedDat() array
        If bInvert Then
            For I = 1 To iSampleN1
                If Not bSelected(I) Then
                    [iN] += 1
                    fSelectedDat([iN]) = fData1(I)
                End If
            Next I
        Else
            For I = 1 To iSampleN1
                If bSelected(I) Then
                    [iN] += 1
                    fSelectedDat([iN]) = fData1(I)
                End If
            Next I
        End If

        fMean = f_SampleMean(fSelectedDat, 1, [iN])
        fSD = f_SampleStandardDeviation(fSelectedDat, fMean, 1, [iN])
        fT = f_TTabulated([iN] - 1, 0.05)
        fLower95 = fMean - fT * fSD / Math.Sqrt([iN])
        fUpper95 = fMean + fT * fSD / Math.Sqrt([iN])

    End Sub
    ''' <summary>
    ''' The t interval is built on ln(1 + x) and each limit is back-transformed, so the interval is
    ''' asymmetric around fGeoMean. Values must exceed −1 for the logs to be finite.
    ''' </summary>
    Public Sub ConfidenceIntervalGeometric1(ByRef fData1() As Double, ByRef iSampleSize As Int32, ByRef fGeoMean As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)

        Dim fTransDat1(iSampleSize + 1) As Double
        Dim I As Int32
        Dim fT, fSD, fMean As Double

        'fLower95 & fUpper95 => logs and then converted to geo means

        'translate to log(1+n) & get arithmetic mean in logs
        For I = 1 To iSampleSize : fTransDat1(I) = Math.Log(1 + fData1(I)) : Next I
        fMean = f_SampleMean(fTransDat1, 1, iSampleSize)
        fSD = f_SampleStandardDeviation(fTransDat1, fMean, 1, iSampleSize)
        fT = f_TTabulated(iSampleSize - 1, 0.05)

        fLower95 = fMean - fT * fSD / Math.Sqrt(iSampleSize)
        fUpper95 = fMean + fT * fSD / Math.Sqrt(iSampleSize)
        fGeoMean = Math.Exp(fMean) - 1
        fLower95 = Math.Exp(fLower95) - 1
        fUpper95 = Math.Exp(fUpper95) - 1

    End Sub
    Public Sub ConfidenceIntervalGeometric1(ByRef iData() As Int32, ByRef iSampleSize As Int32, ByRef fGeoMean As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)

        Dim fTransDat1(iSampleSize + 1) As Double
        Dim I As Int32
        Dim fT, fSD, fMean As Double

        'fLower95 & fUpper95 => logs and then converted to geo means

        'translate to log(1+n) & get arithmetic mean in logs
        For I = 1 To iSampleSize : fTransDat1(I) = Math.Log(1 + iData(I)) : Next I
        fMean = f_SampleMean(fTransDat1, 1, iSampleSize)
        fSD = f_SampleStandardDeviation(fTransDat1, fMean, 1, iSampleSize)
        fT = f_TTabulated(iSampleSize - 1, 0.05)

        fLower95 = fMean - fT * fSD / Math.Sqrt(iSampleSize)
        fUpper95 = fMean + fT * fSD / Math.Sqrt(iSampleSize)
        fGeoMean = Math.Exp(fMean) - 1
        fLower95 = Math.Exp(fLower95) - 1
        fUpper95 = Math.Exp(fUpper95) - 1

    End Sub
    ''' <summary>
    ''' iSampleSize is an output: it is reset here and ends up holding the number of rows used.
    ''' </summary>
    Public Sub ConfidenceIntervalSelectedGeometric(ByRef fData1() As Double, ByRef bSelected() As Boolean, ByRef iSampleN1 As Int32, ByVal bInvert As Boolean, ByRef fGeoMean As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double, ByRef iSampleSize As Int32)

        iSampleSize = 0
        Dim fTransDat1(iSampleN1 + 1) As Double

        Dim I As Int32
        Dim fT, fSD, fMean As Double

        'fLower95 & fUpper95 => logs and then converted to geo means

        If bInvert Then
            For I = 1 To iSampleN1
                If Not bSelected(I) Then
                    iSampleSize += 1
                    fTransDat1(iSampleSize) = Math.Log(1 + fData1(I))
                End If
            Next I
        Else
            For I = 1 To iSampleN1
                If bSelected(I) Then
                    iSampleSize += 1
                    fTransDat1(iSampleSize) = Math.Log(1 + fData1(I))
                End If
            Next I
        End If

        fMean = f_SampleMean(fTransDat1, 1, iSampleSize)
        fSD = f_SampleStandardDeviation(fTransDat1, fMean, 1, iSampleSize)
        fT = f_TTabulated(iSampleSize - 1, 0.05)

        fLower95 = fMean - fT * fSD / Math.Sqrt(iSampleSize)
        fUpper95 = fMean + fT * fSD / Math.Sqrt(iSampleSize)
        fGeoMean = Math.Exp(fMean) - 1
        fLower95 = Math.Exp(fLower95) - 1
        fUpper95 = Math.Exp(fUpper95) - 1

    End Sub
    ''' <summary>
    ''' Copies fData(iRowToUse, 1..iSampleN, iLastDimensionVal) into a 1-based vector and delegates.
    ''' </summary>
    Public Sub ConfidenceInterval(ByRef fData(,,) As Double, ByVal iRowToUse As Int32, ByVal iLastDimensionVal As Int32, ByVal iSampleN As Int32, ByRef fMean As Double, ByRef fSD As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)

        Dim fTempData(iSampleN) As Double
        Dim I As Int32

        For I = 1 To iSampleN
            fTempData(I) = fData(iRowToUse, I, iLastDimensionVal)
        Next I

        'calls the main ConfidenceInterval sub
        ConfidenceInterval(fTempData, iSampleN, fMean, fSD, fLower95, fUpper95)

    End Sub
    Public Sub ConfidenceInterval(ByRef fData(,) As Double, ByVal iRowToUse As Int32, ByVal iSampleN As Int32, ByRef fMean As Double, ByRef fSD As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)

        Dim fTempData(iSampleN) As Double
        Dim I As Int32

        For I = 1 To iSampleN
            fTempData(I) = fData(iRowToUse, I)
        Next I

        'calls the main ConfidenceInterval sub
        ConfidenceInterval(fTempData, iSampleN, fMean, fSD, fLower95, fUpper95)

    End Sub
    ''' <summary>
    ''' Alpha is fixed at 0.05 here, so the limits are always 95%.
    ''' </summary>
    Public Sub ConfidenceInterval(ByRef fData() As Double, ByVal iSampleN As Int32, ByRef fMean As Double, ByRef fSD As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)
        Dim fT As Double
        fMean = f_SampleMean(fData, 1, iSampleN)
        fSD = f_SampleStandardDeviation(fData, fMean, 1, iSampleN)
        fT = f_TTabulated(iSampleN - 1, 0.05)
        fLower95 = fMean - fT * fSD / Math.Sqrt(iSampleN)
        fUpper95 = fMean + fT * fSD / Math.Sqrt(iSampleN)
    End Sub
    ''' <summary>
    ''' Produces exactly the same mean, SD and 95% limits as ConfidenceInterval; no test statistic
    ''' or p-value is computed.
    ''' </summary>
    Public Sub TTest(ByRef fData() As Double, ByRef iSampleN As Int32, ByRef fMean As Double, ByRef fSD As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)

        Dim fT As Double

        fMean = f_SampleMean(fData, 1, iSampleN)
        fSD = f_SampleStandardDeviation(fData, fMean, 1, iSampleN)
        fT = f_TTabulated(iSampleN - 1, 0.05)
        fLower95 = fMean - fT * fSD / Math.Sqrt(iSampleN)
        fUpper95 = fMean + fT * fSD / Math.Sqrt(iSampleN)

    End Sub
    ''' <summary>
    ''' Two-sided normal critical values. Select Case on a Double matches exactly, so only the
    ''' literals listed work. Both 0.005 and an alpha computed as 1 − 0.95 return NaN, and that NaN
    ''' spreads to every limit built from it.
    ''' </summary>
    Public Function f_NormalTabulatedCritcalValue(ByVal fAlpha As Double) As Double

        Select Case fAlpha
            Case 0.1
                Return 1.644854 'p<0.10
            Case 0.05
                Return 1.959964 'p<0.05
            Case 0.01
                Return 2.575829 'p<0.01
            Case 0.001
                Return 3.290527 'p<0.001
        End Select

        Return Double.NaN

    End Function
    ''' <summary>
    ''' Two-tailed critical t values, rounded to 2 decimals. Degrees of freedom between tabulated
    ''' rows use the row below (45 uses 40), which gives a slightly wider interval. Zero or negative
    ''' df fall to Case Else. Any alpha other than 0.05, 0.01 or 0.001 returns 0, which collapses an
    ''' interval to its centre.
    ''' </summary>
    Public Function f_TTabulated(ByVal iDegreesOfFreedom As Int32, ByVal fAlpha As Double) As Double


        If fAlpha = 0.05 Then 'two-tailed (95%)
            Select Case iDegreesOfFreedom
                Case 1
                    Return 12.71
                Case 2
                    Return 4.3
                Case 3
                    Return 3.18
                Case 4
                    Return 2.78
                Case 5
                    Return 2.57
                Case 6
                    Return 2.45
                Case 7
                    Return 2.37
                Case 8
                    Return 2.31
                Case 9
                    Return 2.26
                Case 10
                    Return 2.23
                Case 11
                    Return 2.2
                Case 12
                    Return 2.18
                Case 13
                    Return 2.16
                Case 14
                    Return 2.14
                Case 15
                    Return 2.13
                Case 16
                    Return 2.12
                Case 17
                    Return 2.11
                Case 18
                    Return 2.1
                Case 19
                    Return 2.09
                Case 20
                    Return 2.09
                Case 21
                    Return 2.08
                Case 22
                    Return 2.07
                Case 23
                    Return 2.07
                Case 24
                    Return 2.06
                Case 25
                    Return 2.06
                Case 26
                    Return 2.06
                Case 27
                    Return 2.05
                Case 28
                    Return 2.05
                Case 29
                    Return 2.05
                Case 30 To 39
                    Return 2.04
                Case 40 To 59
                    Return 2.02
                Case 60 To 119
                    Return 2
                Case 120 To 999
                    Return 1.98
                Case Else
                    Return 1.96
            End Select
        ElseIf fAlpha = 0.01 Then 'two-tailed (99%)
            Select Case iDegreesOfFreedom
                Case 1
                    Return 63.66
                Case 2
                    Return 9.93
                Case 3
                    Return 5.84
                Case 4
                    Return 4.6
                Case 5
                    Return 4.03
                Case 6
                    Return 3.71
                Case 7
                    Return 3.5
                Case 8
                    Return 3.36
                Case 9
                    Return 3.25
                Case 10
                    Return 3.17
                Case 11
                    Return 3.11
                Case 12
                    Return 3.06
                Case 13
                    Return 3.01
                Case 14
                    Return 2.98
                Case 15
                    Return 2.95
                Case 16
                    Return 2.92
                Case 17
                    Return 2.9
                Case 18
                    Return 2.88
                Case 19
                    Return 2.86
                Case 20
                    Return 2.85
                Case 21
                    Return 2.83
                Case 22
                    Return 2.82
                Case 23
                    Return 2.82
                Case 24
                    Return 2.8
                Case 25
                    Return 2.79
                Case 26
                    Return 2.78
                Case 27
                    Return 2.77
                Case 28
                    Return 2.76
                Case 29
                    Return 2.76
                Case 30 To 39
                    Return 2.75
                Case 40 To 59
                    Return 2.7
                Case 60 To 119
                    Return 2.66
                Case 120 To 999
                    Return 2.62
                Case Else
                    Return 2.58
            End Select
        ElseIf fAlpha = 0.001 Then 'two-tailed (99.9%)
            Select Case iDegreesOfFreedom
                Case 1
                    Return 636.62
                Case 2
                    Return 31.6
                Case 3
                    Return 12.92
                Case 4
                    Return 8.61
                Case 5
                    Return 6.87
                Case 6
                    Return 5.96
                Case 7
                    Return 5.41
                Case 8
                    Return 5.04
                Case 9
                    Return 4.78
                Case 10
                    Return 4.59
                Case 11
                    Return 4.44
                Case 12
                    Return 4.32
                Case 13
                    Return 4.22
                Case 14
                    Return 4.14
                Case 15
                    Return 4.07
                Case 16
                    Return 4.02
                Case 17
                    Return 3.97
                Case 18
                    Return 3.92
                Case 19
                    Return 3.88
                Case 20
                    Return 3.85
                Case 21
                    Return 3.82
                Case 22
                    Return 3.79
                Case 23
                    Return 3.77
                Case 24
                    Return 3.75
                Case 25
                    Return 3.73
                Case 26
                    Return 3.71
                Case 27
                    Return 3.69
                Case 28
                    Return 3.67
                Case 29
                    Return 3.66
                Case 30 To 39
                    Return 3.65
                Case 40 To 59
                    Return 3.55
                Case 60 To 119
                    Return 3.46
                Case 120 To 999
                    Return 3.37
                Case Else
                    Return 3.29
            End Select
        Else
            Return 0 'Alpha incorrectly specified
        End If
    End Function
    ''' <summary>
    ''' Wilson score interval for the share of iData(iFirst..iLast) above zero; zero and negatives
    ''' count as not positive. The limits stay within 0..1 even when all or none are positive.
    ''' Example: 8 of 10 at alpha 0.05 gives (0.490, 0.943).
    ''' </summary>
    Public Sub ConfidenceIntervalForProportionPositive(ByRef iData() As Int32, ByVal iFirst As Int32, ByVal iLast As Int32, ByRef fAlpha As Double, ByRef fSampleProportion As Double, ByRef fLowerLimit As Double, ByRef fUpperLimit As Double)

        'if alpha = 0.1 == 90% CI
        'if alpha = 0.05 == 95% CI (NORMALLY USED FOR PVALUE)
        'if alpha = 0.01 == 99% CI
        'if alpha = 0.005 == 99.5% CI
        'if alpha = 0.001   == 99.9% CI

        If iFirst > iLast Or iData Is Nothing Then
            fLowerLimit = Double.NaN
            fUpperLimit = Double.NaN
            fSampleProportion = Double.NaN
            Exit Sub
        End If

        'get overall count for z(alpha/2)
        Dim iCount As Int32 = iLast - iFirst + 1

        Dim I As Int32
        Dim iPositiveCount As Int32

        'get positive count
        For I = iFirst To iLast
            If iData(I) > 0 Then iPositiveCount += 1
        Next I

        fSampleProportion = iPositiveCount / iCount

        Dim fZ As Double = f_NormalTabulatedCritcalValue(fAlpha)
        Dim n As Double, X As Double
        n = iCount : X = fSampleProportion

        fLowerLimit = 1 / (1 + 1 / n * fZ * fZ) * _
            (X + 1 / (2 * n) * fZ * fZ - _
            fZ * _
            Math.Sqrt(1 / n * X * (1 - X) + 1 / (4 * n * n) * fZ * fZ))

        fUpperLimit = 1 / (1 + 1 / n * fZ * fZ) * _
            (X + 1 / (2 * n) * fZ * fZ + _
            fZ * _
            Math.Sqrt(1 / n * X * (1 - X) + 1 / (4 * n * n) * fZ * fZ))

    End Sub
    Public Sub ConfidenceIntervalForProportionPositive(ByRef iNumberSelected As Int32, ByVal iCount As Int32, ByRef fAlpha As Double, ByRef fSampleProportion As Double, ByRef fLowerLimit As Double, ByRef fUpperLimit As Double)

        'if alpha = 0.1 == 90% CI
        'if alpha = 0.05 == 95% CI (NORMALLY USED FOR PVALUE)
        'if alpha = 0.01 == 99% CI
        'if alpha = 0.005 == 99.5% CI
        'if alpha = 0.001   == 99.9% CI

        If iCount < 1 Then
            fLowerLimit = Double.NaN
            fUpperLimit = Double.NaN
            fSampleProportion = Double.NaN
            Exit Sub
        End If


        fSampleProportion = iNumberSelected / iCount

        Dim fZ As Double = f_NormalTabulatedCritcalValue(fAlpha)
        Dim n As Double, X As Double
        n = iCount : X = fSampleProportion

        fLowerLimit = 1 / (1 + 1 / n * fZ * fZ) * _
            (X + 1 / (2 * n) * fZ * fZ - _
            fZ * _
            Math.Sqrt(1 / n * X * (1 - X) + 1 / (4 * n * n) * fZ * fZ))

        fUpperLimit = 1 / (1 + 1 / n * fZ * fZ) * _
            (X + 1 / (2 * n) * fZ * fZ + _
            fZ * _
            Math.Sqrt(1 / n * X * (1 - X) + 1 / (4 * n * n) * fZ * fZ))

    End Sub
    ''' <summary>
    ''' fSampleProportion is ByVal, so when the size is below 1 only the two limits report the
    ''' failure to the caller.
    ''' </summary>
    Public Sub ConfidenceIntervalForSampleProportion(ByVal fSampleProportion As Double, ByVal iSampleSize As Int32, ByVal fAlpha As Double, ByRef fLowerLimit As Double, ByRef fUpperLimit As Double)

        'if alpha = 0.1 == 90% CI
        'if alpha = 0.05 == 95% CI (NORMALLY USED FOR PVALUE)
        'if alpha = 0.01 == 99% CI
        'if alpha = 0.005 == 99.5% CI
        'if alpha = 0.001   == 99.9% CI

        If iSampleSize < 1 Then
            fLowerLimit = Double.NaN
            fUpperLimit = Double.NaN
            fSampleProportion = Double.NaN
            Exit Sub
        End If

        Dim fZ As Double = f_NormalTabulatedCritcalValue(fAlpha)
        Dim n As Double, X As Double
        n = iSampleSize : X = fSampleProportion

        fLowerLimit = 1 / (1 + 1 / n * fZ * fZ) * _
            (X + 1 / (2 * n) * fZ * fZ - _
            fZ * _
            Math.Sqrt(1 / n * X * (1 - X) + 1 / (4 * n * n) * fZ * fZ))

        fUpperLimit = 1 / (1 + 1 / n * fZ * fZ) * _
            (X + 1 / (2 * n) * fZ * fZ + _
            fZ * _
            Math.Sqrt(1 / n * X * (1 - X) + 1 / (4 * n * n) * fZ * fZ))

    End Sub

    ''' <summary>
    ''' Fieller's interval for mean_A / mean_B, with t on nA + nB − 2 degrees of freedom. f_1MinusG
    ''' holds g = (t·SEM_B/mean_B)². Once g reaches 1, mean_B is not significantly different from
    ''' zero and the interval is unbounded, so NaN is returned. An alpha with no t table gives t =
    ''' 0, and both limits then equal the ratio.
    ''' </summary>
    Public Sub ConfidenceIntervalForSampleQuotient(ByVal fMean_A As Double, ByVal fSD_A As Double, ByVal iSampleSizeA As Int32, ByVal fMean_B As Double, ByVal fSD_B As Double, ByVal iSampleSizeB As Int32, ByVal fAlpha As Double, ByRef fLowerLimit As Double, ByRef fUpperLimit As Double)

        'This provides CI for the ratio of two sample means (A/B) using Fieller's Theorem

        'if alpha = 0.1 == 90% CI
        'if alpha = 0.05 == 95% CI (NORMALLY USED FOR PVALUE)
        'if alpha = 0.01 == 99% CI
        'if alpha = 0.005 == 99.5% CI
        'if alpha = 0.001   == 99.9% CI

        'means and sds are zero unless calculated in the calling routine
        If iSampleSizeA < 1 Or iSampleSizeB < 1 Or fMean_B = 0 Then
            fLowerLimit = Double.NaN
            fUpperLimit = Double.NaN
            Exit Sub
        End If

        'df = n1 + n2 -2
        Dim fT As Double = f_TTabulated(iSampleSizeA + iSampleSizeB - 2, fAlpha)

        'standard error of mean (sem) of A & sem of B
        Dim fSEM_A As Double = fSD_A / Math.Sqrt(iSampleSizeA)
        Dim fSEM_B As Double = fSD_B / Math.Sqrt(iSampleSizeB)

        '1 - g:
        Dim f_1MinusG As Double = (fT * fSEM_B / fMean_B) ^ 2
        If f_1MinusG >= 1 Then
            'this is the Fieller's theorm condition
            fLowerLimit = Double.NaN
            fUpperLimit = Double.NaN
            Exit Sub
        End If

        'ratio / (1 - g):
        Dim fRatioOverMinus1G As Double = (fMean_A / fMean_B) / (1 - f_1MinusG)

        'fieller deviation:
        Dim fFiller As Double = fRatioOverMinus1G * Math.Sqrt((1 - f_1MinusG) * fSEM_A ^ 2 / fMean_A ^ 2 + fSEM_B ^ 2 / fMean_B ^ 2)

        'CI:
        fLowerLimit = fRatioOverMinus1G - fT * fFiller
        fUpperLimit = fRatioOverMinus1G + fT * fFiller

    End Sub

    ''' <summary>
    ''' Log-method interval for pA/pB: SE(ln ratio) = √((nA − a)/(a·nA) + (nB − b)/(b·nB)), where
    ''' the counts are rebuilt as p × n. The continuity option adds 0.5 to the counts in the SE
    ''' only. Example without correction: 20/100 vs 10/100 gives a ratio of 2, SE ≈ 0.361 and limits
    ''' ≈ 0.99 and 4.05.
    ''' </summary>
    Public Sub ConfidenceIntervalForSampleProportionRatio(ByVal fSampleProportionA As Double, ByVal iSampleSizeA As Int32, ByVal fSampleProportionB As Double, ByVal iSampleSizeB As Int32, ByVal fAlpha As Double, ByRef fProportionRatio As Double, ByRef fLowerLimit As Double, ByRef fUpperLimit As Double, Optional bUseContinuityCorrection As Boolean = True)

        'if alpha = 0.1 == 90% CI
        'if alpha = 0.05 == 95% CI (NORMALLY USED FOR PVALUE)
        'if alpha = 0.01 == 99% CI
        'if alpha = 0.005 == 99.5% CI
        'if alpha = 0.001   == 99.9% CI

        If iSampleSizeA < 1 Or iSampleSizeB < 1 Or fSampleProportionB = 0 Then
            ' When this returns early, fProportionRatio is left unchanged.
            fLowerLimit = Double.NaN
            fUpperLimit = Double.NaN
            Exit Sub
        End If

        fProportionRatio = fSampleProportionA / fSampleProportionB

        Dim fZ As Double = f_NormalTabulatedCritcalValue(fAlpha)
        Dim fRAWA As Double = fSampleProportionA * iSampleSizeA
        'apply Yate's Continuity correction by default:
        If bUseContinuityCorrection Then fRAWA += 0.5

        Dim fRAWB As Double = fSampleProportionB * iSampleSizeB
        'apply Yate's Continuity correction by default:
        If bUseContinuityCorrection Then fRAWB += 0.5

        Dim fNA As Double = iSampleSizeA
        Dim fNB As Double = iSampleSizeB

        Dim fDeltaZ As Double = fZ * Math.Sqrt((fNA - fRAWA) / fRAWA / fNA + (fNB - fRAWB) / fRAWB / fNB)
        Dim fLogProportionRatio As Double = Math.Log(fProportionRatio)

        fLowerLimit = Math.Exp(fLogProportionRatio - fDeltaZ)
        fUpperLimit = Math.Exp(fLogProportionRatio + fDeltaZ)

    End Sub

    Public Sub ConfidenceIntervalForRiskRatio(ByVal fSampleProportionA As Double, ByVal iSampleSizeA As Int32, ByVal fSampleProportionB As Double, ByVal iSampleSizeB As Int32, ByVal fAlpha As Double, ByRef fProportionRatio As Double, ByRef fLowerLimit As Double, ByRef fUpperLimit As Double, Optional bUseContinuityCorrection As Boolean = True)

        ConfidenceIntervalForSampleProportionRatio(fSampleProportionA, iSampleSizeA, fSampleProportionB, iSampleSizeB, fAlpha, fProportionRatio, fLowerLimit, fUpperLimit, bUseContinuityCorrection)

    End Sub
    ''' <summary>
    ''' If there are no successes in A, the ratio is 0, its log is −∞, and both limits come out as
    ''' 0.
    ''' </summary>
    Public Sub ConfidenceIntervalForSampleProportionRatio(ByVal iNumberOfSuccessesA As Int32, ByVal iNumberOfTrialsA As Int32, ByVal iNumberOfSuccessesB As Int32, ByVal iNumberOfTrialsB As Int32, ByVal fAlpha As Double, ByRef fProportionRatio As Double, ByRef fLowerLimit As Double, ByRef fUpperLimit As Double, Optional bUseContinuityCorrection As Boolean = True)

        'if alpha = 0.1 == 90% CI
        'if alpha = 0.05 == 95% CI (NORMALLY USED FOR PVALUE)
        'if alpha = 0.01 == 99% CI
        'if alpha = 0.005 == 99.5% CI
        'if alpha = 0.001   == 99.9% CI

        If iNumberOfTrialsA < 1 Or iNumberOfTrialsB < 1 Or iNumberOfSuccessesB = 0 Then
            fLowerLimit = Double.NaN
            fUpperLimit = Double.NaN
            Exit Sub
        End If

        fProportionRatio = (iNumberOfSuccessesA / iNumberOfTrialsA) / (iNumberOfSuccessesB / iNumberOfTrialsB)

        Dim fZ As Double = f_NormalTabulatedCritcalValue(fAlpha)

        Dim fRAWA As Double = iNumberOfSuccessesA
        'apply Yate's Continuity correction by default:
        If bUseContinuityCorrection Then fRAWA += 0.5

        Dim fRAWB As Double = iNumberOfSuccessesB
        'apply Yate's Continuity correction by default:
        If bUseContinuityCorrection Then fRAWB += 0.5

        Dim fNA As Double = iNumberOfTrialsA
        Dim fNB As Double = iNumberOfTrialsB

        Dim fDeltaZ As Double = fZ * Math.Sqrt((fNA - fRAWA) / fRAWA / fNA + (fNB - fRAWB) / fRAWB / fNB)
        Dim fLogProportionRatio As Double = Math.Log(fProportionRatio)

        fLowerLimit = Math.Exp(fLogProportionRatio - fDeltaZ)
        fUpperLimit = Math.Exp(fLogProportionRatio + fDeltaZ)

    End Sub

    ''' <summary>
    ''' Mean of ln(fOffset + x) over the 0-based column iCol. Negatives are skipped unless
    ''' bTreatNegativeAsZero is set. Text reads as 0 and is counted. fOffset must be above 0 for
    ''' zeros to give finite logs. Returns −1 when nothing was counted.
    ''' </summary>
    Public Function f_LogMean(ByRef sFilename As String, ByVal iCol As Int32, ByVal fOffset As Double, ByVal bSkipFirstLine As Boolean, ByVal bTreatNegativeAsZero As Boolean) As Double

        Dim sr As New StreamReader(sFilename)
        Dim s, astr() As String
        Dim N As Int32
        Dim X As Double, temp As Double
        s = sr.ReadLine
        If s IsNot Nothing AndAlso bSkipFirstLine = True Then s = sr.ReadLine
        While s IsNot Nothing

            astr = s.Split(ControlChars.Tab) : If UBound(astr) < iCol Then GoTo NextLine

            'with vbTab & FV & vbTab & FSums
            Try
                X = Val(astr(iCol))
                If bTreatNegativeAsZero Then
                    If X < 0 Then X = 0
                End If
                If X >= 0 Then
                    N += 1
                    temp += Math.Log(fOffset + X)
                End If
            Catch ex As Exception
            End Try

NextLine:
            s = sr.ReadLine
        End While
        sr.Close()
        ' Lets the form repaint after a long file read.
        Application.DoEvents()

        If N > 0 Then
            Return temp / N
        Else
            Return -1

        End If

    End Function

    Public Sub BootStrapMeanConfidenceInterval(ByRef fData() As Double, ByVal iDataCount As Int32, ByVal fConfidenceProportion As Double, ByVal iBootstrapIterations As Int32, ByRef fMean As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)

        Dim iTrial As Int32, iValue As Int32
        Dim iSubscript(iBootstrapIterations) As Int32
        Dim fYbar(iBootstrapIterations) As Double
        Dim fSubTotal As Double
        ' Reseeds from the system timer, so repeated calls give different intervals and runs are
        ' not reproducible.
        Randomize()

        Dim iUpperLimit As Int32
        Dim iLowerLimit As Int32

        For iTrial = 1 To iBootstrapIterations
            fSubTotal = 0
            iSubscript(iTrial) = iTrial
            For iValue = 1 To iDataCount
                ' Rnd returns values in [0, 1), so Floor(Rnd × n) + 1 falls in 1..iDataCount. This
                ' is a 1-based draw with replacement.
                fSubTotal += fData(Math.Floor(Rnd() * iDataCount) + 1)
            Next iValue
            fYbar(iTrial) = fSubTotal / iDataCount
        Next iTrial

        'Sort fybar ascending
        Sort.QuickSortDoubleViaIndex(fYbar, iSubscript, 1, iBootstrapIterations)

        ' Example with 1000 iterations and 0.05: 0.975 × 1000 gives index 975, and the lower index
        ' is 1000 − 975 = 25. These are the 2.5% and 97.5% positions. The Double is rounded when
        ' assigned to Int32, and the iteration count must be large enough that the lower index is
        ' at least 1.
        iUpperLimit = ((1 - fConfidenceProportion / 2) * iBootstrapIterations)
        iLowerLimit = iBootstrapIterations - iUpperLimit

        ' The sorted order is read through iSubscript: the k-th smallest mean is
        ' fYbar(iSubscript(k)).
        fLower95 = fYbar(iSubscript(iLowerLimit))
        fUpper95 = fYbar(iSubscript(iUpperLimit))

        ' fMean is the plain mean of the original data, not the mean of the bootstrap means.
        fMean = f_SampleMean(fData, 1, iDataCount)
    End Sub

    ''' <summary>
    ''' Resamples from a frequency table instead of raw data. Each trial draws iDataCount values
    ''' using the probabilities in fValueProportion and averages them. Arrays are 1-based. With
    ''' fewer than 2 values or 2 data points, the sub returns without touching fMean or the limits.
    ''' </summary>
    Public Sub BootStrapMeanConfidenceIntervalFromFrequencyTable(ByRef iValue() As Int32, ByVal fValueProportion() As Double, ByVal iValueCount As Int32, ByVal iDataCount As Int32, ByVal fConfidenceProportion As Double, ByVal iBootstrapIterations As Int32, ByRef fMean As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)
        'iValue() contains the values present in the original data (in ascending order),
        'e.g. 1,2,4,5,7,8
        'fValueProportion() contains the proportions of the original data which are represented by each
        'value in iValue(), i.e. proportion of first value in iValue() in orig data, proportion of second
        'value in original data, etc.
        'Note that the sum of fValueProportion() must be 1.0, and therefore these proportions must be
        'calculated where the values do not occur, e.g. in above example the values in fValueProportion() could be:
        '0.1,0.2,0.01,0.4,0.3,0.0
        'There are two other ways the original data vector may be represented:
        'an integer variable containing the total number of values in the original vector, i.e. iDataCount
        'an integer array containing contiguous values and frequencies, i.e. iFrequencyTable()
        '1,12,2,4,5,10,7,21,8,3
        'as can be seen, the frequencies can simply be worked out from fValueProportion() & iDataCount

        'we create the bootstrapped data array in the form of a vector where
        'each value occurs only once, e.g. iValue() = 1,2,4,5,7,8
        'iInstanceOfValue() = 1,1,2,3,5,7,0

        If iValueCount < 2 OrElse iDataCount < 2 Then Exit Sub

        Dim iData As Int32, iTrial As Int32, iSubscript(iBootstrapIterations) As Int32, fYbar(iBootstrapIterations) As Double

        Randomize()

        Dim iUpperLimit As Int32
        Dim iLowerLimit As Int32

        'load iData()
        'get accumulative frequencies
        Dim fAccumProportion(iValueCount) As Double
        Dim fRand As Double, iInstanceOfValue(iValueCount) As Int32
        Dim I As Int32

        'we sum the value proportions to construct the accumulating proportions
        'e.g. for 0.1,0.1,0.2,0.4,0.1,0.1
        'we obtain 0.1,0.2,0.4,0.8,0.9,1.0
        'this gives accumulative frequencies useful for the bootstrapping function,
        'i.e. anything less than 0.8 corresponds to the first 4 values:
        'i.e. 0.1,0.1,0.2,0.4
        fAccumProportion(1) = fValueProportion(1)
        For I = 2 To iValueCount
            fAccumProportion(I) = fAccumProportion(I - 1) + fValueProportion(I)
        Next I

        'now do the bootstraps as an instance of value
        For iTrial = 1 To iBootstrapIterations

            'clear iInstanceOfValue vector
            For I = 1 To iValueCount : iInstanceOfValue(I) = 0 : Next I

            'make a bootstrapped data vector
            For iData = 1 To iDataCount
                fRand = Rnd()
                For I = 1 To iValueCount
                    ' This is an inverse-CDF draw: the first value whose cumulative proportion
                    ' reaches the random number is taken. With cumulative proportions 0.1, 0.2,
                    ' 0.4, 0.8, 0.9, 1.0, a draw of 0.55 picks the fourth value. The last
                    ' cumulative value must reach 1; a draw above it is counted under no value but
                    ' still sits in the iDataCount divisor.
                    If fRand <= fAccumProportion(I) Then
                        iInstanceOfValue(I) += 1
                        Exit For
                    End If
                Next I
            Next iData

            iSubscript(iTrial) = iTrial

            'now get the mean of the iBootstrappedData by summing the multiplication
            'of each value and frequency in the bootstrapped data
            For I = 1 To iValueCount
                ' Each trial's slot starts at zero because each element of the freshly dimensioned
                ' array is written for one trial only.
                fYbar(iTrial) += iValue(I) * iInstanceOfValue(I)
            Next I
            fYbar(iTrial) = fYbar(iTrial) / iDataCount
        Next iTrial

        'Sort fybar ascending
        Sort.QuickSortDoubleViaIndex(fYbar, iSubscript, 1, iBootstrapIterations)

        iUpperLimit = ((1 - fConfidenceProportion / 2) * iBootstrapIterations)
        iLowerLimit = iBootstrapIterations - iUpperLimit

        fLower95 = fYbar(iSubscript(iLowerLimit))
        fUpper95 = fYbar(iSubscript(iUpperLimit))

        fMean = 0
        For I = 1 To iValueCount
            ' fMean is the exact mean implied by the proportions, not a bootstrap estimate.
            fMean += iValue(I) * fValueProportion(I)
        Next I

    End Sub
    ''' <summary>
    ''' Takes bootstrap statistics the caller has already computed. fConfidenceProportion is the
    ''' two-sided tail share, so 0.05 gives positions 25 and 975 of 1000. fMean here is the mean of
    ''' the bootstrap values.
    ''' </summary>
    Public Sub ConfidenceIntervalFromBootstrap(ByRef fBootstrapIndicator() As Double, ByVal iBootstrapIterations As Int32, ByVal fConfidenceProportion As Double, ByRef fMean As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)

        Dim iSubscript(iBootstrapIterations) As Int32, iUpperLimit As Int32, iLowerLimit As Int32
        Dim iBoot As Int32
        For iBoot = 1 To iBootstrapIterations : iSubscript(iBoot) = iBoot : Next iBoot

        'Sort fybar ascending
        Call Sort.QuickSortDoubleViaIndex(fBootstrapIndicator, iSubscript, 1, iBootstrapIterations)

        iUpperLimit = (1 - fConfidenceProportion / 2) * iBootstrapIterations
        iLowerLimit = iBootstrapIterations - iUpperLimit

        fLower95 = fBootstrapIndicator(iSubscript(iLowerLimit))
        fUpper95 = fBootstrapIndicator(iSubscript(iUpperLimit))

        fMean = f_SampleMean(fBootstrapIndicator, 1, iBootstrapIterations)
    End Sub

    ''' <summary>
    ''' Same as above, for row iGroup of fBootstrapIndicatorD(group, iteration); the row is copied
    ''' out first.
    ''' </summary>
    Public Sub ConfidenceIntervalFromBootstrap(ByRef fBootstrapIndicatorD(,) As Double, ByVal iGroup As Int32, ByVal iBootstrapIterations As Int32, ByVal fConfidenceProportion As Double, ByRef fMean As Double, ByRef fLower95 As Double, ByRef fUpper95 As Double)

        Dim iSubscript(iBootstrapIterations) As Int32
        Dim iBoot As Int32
        Dim fTempArr(iBootstrapIterations) As Double

        For iBoot = 1 To iBootstrapIterations
            iSubscript(iBoot) = iBoot
            fTempArr(iBoot) = fBootstrapIndicatorD(iGroup, iBoot)
        Next iBoot

        Dim iUpperLimit As Int32
        Dim iLowerLimit As Int32

        'Sort fybar ascending
        Call Sort.QuickSortDoubleViaIndex(fTempArr, iSubscript, 1, iBootstrapIterations)
        iUpperLimit = (1 - fConfidenceProportion / 2) * iBootstrapIterations
        iLowerLimit = iBootstrapIterations - iUpperLimit

        fLower95 = fTempArr(iSubscript(iLowerLimit))
        fUpper95 = fTempArr(iSubscript(iUpperLimit))

        fMean = f_SampleMean(fTempArr, 1, iBootstrapIterations)
    End Sub

    Public Sub PrintVector(ByRef fData() As Double, ByVal iFirst As Int32, ByVal iLast As Int32, ByRef sFileName As String)

        Dim sw As New StreamWriter(sFileName)
        Dim i As Int32
        For i = iFirst To iLast
            sw.WriteLine(Format(fData(i), "0.000"))
        Next i
        sw.Close()

    End Sub

    ''' <summary>
    ''' The header lists group numbers 1..iGroupCount. Each following line is one index i with
    ''' fData(group, i) for every group. iGroupCount must be at least 1.
    ''' </summary>
    Public Sub PrintTable(ByRef fData(,) As Double, ByVal iGroupCount As Int32, ByVal iFirst As Int32, ByVal iLast As Int32, ByRef sFileName As String)

        Dim sw As New StreamWriter(sFileName)
        Dim i As Int32, J As Int32
        For J = 1 To iGroupCount - 1
            sw.Write(J & vbTab)
        Next J
        sw.WriteLine(iGroupCount)

        For i = iFirst To iLast
            For J = 1 To iGroupCount - 1
                sw.Write(Format(fData(J, i), "0.000") & vbTab)
            Next J
            sw.WriteLine(Format(fData(iGroupCount, i), "0.000"))
        Next i

        sw.Close()

    End Sub

    ''' <summary>
    ''' Column numbers arrive 1-based and are turned 0-based. iColList is an array, so the decrement
    ''' also changes the caller's values, and passing the same array twice shifts the columns twice.
    ''' A split or non-blank column of 0 becomes −1, meaning "not used". Each input's output goes to
    ''' s_ChopFileNameExtension of its path plus _CIs.txt.
    ''' </summary>
    Public Sub CalculateMeanAnd95CIForColsInAllFiles(ByRef sFileList() As String, ByRef iColList() As Int32, ByVal iSplitCol As Int32, ByRef sSplitDelimiterUseTextAfter As String, ByVal iNonBlankCol As Int32)

        iSplitCol -= 1 'column for split
        iNonBlankCol -= 1
        Dim I As Int32
        For I = 0 To UBound(iColList) : iColList(I) -= 1 : Next I
        For I = 0 To UBound(sFileList)
            CalculateMeanAnd95CIForColsInFile(sFileList(I), iColList, iSplitCol, sSplitDelimiterUseTextAfter, iNonBlankCol, s_ChopFileNameExtension(sFileList(I)) & "_CIs.txt")
        Next I

    End Sub
    ''' <summary>
    ''' Lines without a tab are ignored. Empty or absent cells are stored as −1 in both d and d2,
    ''' while text that Val cannot read becomes 0. d2 holds ln(1 + x) for every other value, so the
    ''' geometric columns need no second pass.
    ''' </summary>
    Public Sub CalculateMeanAnd95CIForColsInFile(ByRef sInputFile As String, ByRef iColList() As Int32, ByVal iSplitCol As Int32, ByRef sSplitDelimiterUseTextAfter As String, ByVal iNonBlankCol As Int32, ByRef sSaveFile As String)

        Dim iMissingVal As Int32 = -1 'this has to be changed to d(ata)2 to prevent weird behaviour due to missing values
        Dim iL As Int32 = i_CountLinesInFile(sInputFile, False)
        Application.DoEvents()
        If iL < 2 Then Exit Sub

        Dim d(UBound(iColList), iL) As Double
        Dim d2(UBound(iColList), iL) As Double

        Dim bNonBlank(iL) As Boolean

        'for splits:
        Dim iTotalSplits As Int32 = 100
        Dim sSV(iTotalSplits) As String, iSV(iTotalSplits) As Int32, iSVCount(iTotalSplits) As Int32, iValuesCount As Int32
        Dim iSplit(iL) As Int32

        Dim sr As StreamReader
        Dim s, sHeadings() As String, sLine() As String, sSplitV As String
        Dim c, iLineCount, iSplitMark As Int32
        sr = New StreamReader(sInputFile)


        s = sr.ReadLine
        If Not s = "" Then
            sHeadings = s.Split(ControlChars.Tab)
            s = sr.ReadLine
        End If

        Do Until s Is Nothing
            If s.IndexOf(vbTab) >= 0 Then
                iLineCount += 1 'overall line count

                sLine = s.Split(vbTab)

                'get vals
                For c = 0 To UBound(iColList) 'col runs across all sheets and is a col index
                    If UBound(sLine) >= iColList(c) Then
                        If Not sLine(iColList(c)) = "" Then
                            Try
                                d(c, iLineCount) = Val(sLine(iColList(c)))
                            Catch ex As Exception
                                d(c, iLineCount) = iMissingVal
                            End Try
                        Else
                            d(c, iLineCount) = iMissingVal
                        End If
                    Else
                        d(c, iLineCount) = iMissingVal
                    End If
                    If d(c, iLineCount) = iMissingVal Then
                        d2(c, iLineCount) = iMissingVal
                    Else
                        'NB ***** here we create ln(1+x) to allow for zeros:
                        d2(c, iLineCount) = Math.Log(d(c, iLineCount) + 1)
                    End If
                Next c

                'get non-blank col
                If iNonBlankCol < 0 OrElse (iNonBlankCol <= UBound(sLine) AndAlso Not sLine(iNonBlankCol) = "") Then
                    ' A negative iNonBlankCol puts every line in the non-blank group.
                    bNonBlank(iLineCount) = True
                Else
                    bNonBlank(iLineCount) = False
                End If

                If Not iSplitCol < 0 AndAlso iSplitCol <= UBound(sLine) Then
                    '******************* get split bit of sThisLine()
                    If Not sSplitDelimiterUseTextAfter = "" Then
                        ' Only the text after the last delimiter is kept, and exactly one
                        ' character is skipped after it, so the delimiter is assumed to be a
                        ' single character. If there is no match, the whole cell is the split
                        ' value.
                        iSplitMark = sLine(iSplitCol).LastIndexOf(sSplitDelimiterUseTextAfter)
                        If Not iSplitMark < 0 Then
                            sSplitV = sLine(iSplitCol).Substring(iSplitMark + 1) 'just return the bit after the delimiter
                        Else
                            'no change -> delimiter not found
                            sSplitV = sLine(iSplitCol)
                        End If
                    Else
                        sSplitV = sLine(iSplitCol)
                    End If

                    iSplit(iLineCount) = i_GetTriePositionForString(sSplitV, sSV, iSV, iSVCount, iValuesCount, False) 'gets position & adds term to trie if not already present
                End If

            End If

            s = sr.ReadLine
        Loop

        sr.Close()


        Application.DoEvents()
        If iLineCount = 0 Then Exit Sub

        Dim dMeanSplitBlank As Double 'for splits
        Dim dL95SplitBlank As Double 'for splits
        Dim dU95SplitBlank As Double 'for splits
        Dim dSDSplitBlank As Double 'for splits
        Dim dMeanSplitNonBlank As Double 'for splits
        Dim dL95SplitNonBlank As Double 'for splits
        Dim dU95SplitNonBlank As Double 'for splits
        Dim dSDSplitNonBlank As Double 'for splits

        Dim dGeoMeanSplitBlank As Double 'for splits
        Dim dGeoL95SplitBlank As Double 'for splits
        Dim dGeoU95SplitBlank As Double 'for splits
        Dim dLogSDSplitBlank As Double 'for splits
        Dim dGeoMeanSplitNonBlank As Double 'for splits
        Dim dGeoL95SplitNonBlank As Double 'for splits
        Dim dGeoU95SplitNonBlank As Double 'for splits
        Dim dLogSDSplitNonBlank As Double 'for splits

        Dim iNonBlankSktCount As Int32 '(length of TempBlank() and TempNonBlank() vectors)
        Dim iBlankSktCount As Int32
        Dim TempBlank(iLineCount) As Double 'for splits & total
        Dim TempNonBlank(iLineCount) As Double 'for splits & total
        Dim TempLogBlank(iLineCount) As Double 'log
        Dim TempLogNonBlank(iLineCount) As Double 'for log GeoMeann

        Dim sw As New StreamWriter(sSaveFile)

        For c = 0 To UBound(iColList)

            ' Each column gets its own block: its heading, a header row, one line per split, then
            ' a blank line.
            sw.WriteLine(sHeadings(iColList(c)))
            sw.Write("Split" & vbTab & "SampleSizeSplitNonblank" & vbTab & "MeanSplitNonblank" & vbTab & "L95SplitNonblank" & vbTab & "U95SplitNonblank" & vbTab & "SDSplitNonblank" & vbTab & "GeoMeanSplitNonblank" & vbTab & "GeoL95SplitNonblank" & vbTab & "GeoU95SplitNonblank" & vbTab & "LogSDSplitNonblank")
            sw.WriteLine(vbTab & "SampleSizeSplitBlank" & vbTab & "MeanSplitBlank" & vbTab & "L95SplitBlank" & vbTab & "U95SplitBlank" & vbTab & "SDSplitBlank" & vbTab & "GeoMeanSplitBlank" & vbTab & "GeoL95SplitBlank" & vbTab & "GeoU95SplitBlank" & vbTab & "LogSDSplitBlank")

            For iSplitMark = 1 To iValuesCount

                'reset barrows for both related and unrealted sample vectors
                iBlankSktCount = 0
                iNonBlankSktCount = 0

                ' Rows whose split was never set keep 0, which this loop, starting at split 1,
                ' never matches.
                For iLineCount = 1 To iL
                    If iSplit(iLineCount) = iSplitMark AndAlso Not d(c, iLineCount) = iMissingVal Then
                        If bNonBlank(iLineCount) Then
                            iNonBlankSktCount += 1
                            TempNonBlank(iNonBlankSktCount) = d(c, iLineCount) 'net
                            TempLogNonBlank(iNonBlankSktCount) = d2(c, iLineCount) 'log
                        Else
                            iBlankSktCount += 1
                            TempBlank(iBlankSktCount) = d(c, iLineCount) 'net
                            TempLogBlank(iBlankSktCount) = d2(c, iLineCount) 'log
                        End If
                    End If
                Next iLineCount

                '-------------------------------------------------------------------------------
                'assign values for Mean only data
                If iBlankSktCount = 0 Then
                    ' With no rows the means are NaN, but the bars are written as 0.
                    dMeanSplitBlank = Double.NaN
                    dL95SplitBlank = 0
                    dU95SplitBlank = 0
                    dSDSplitBlank = Double.NaN 'if change to value must change interactive chart displaying vars
                    dGeoMeanSplitBlank = Double.NaN
                    dGeoL95SplitBlank = 0
                    dGeoU95SplitBlank = 0
                    dLogSDSplitBlank = Double.NaN
                ElseIf iBlankSktCount = 1 Then
                    ' A single value has no interval, so its limits are NaN. The geo-mean column
                    ' holds the raw value and the log-SD column holds its log.
                    dMeanSplitBlank = TempBlank(1)
                    dL95SplitBlank = Double.NaN
                    dU95SplitBlank = Double.NaN
                    dSDSplitBlank = Double.NaN
                    dGeoMeanSplitBlank = TempBlank(1)
                    dGeoL95SplitBlank = Double.NaN
                    dGeoU95SplitBlank = Double.NaN
                    dLogSDSplitBlank = TempLogBlank(1)
                Else
                    ConfidenceInterval(TempBlank, iBlankSktCount, dMeanSplitBlank, dSDSplitBlank, dL95SplitBlank, dU95SplitBlank)
                    ' The output holds error-bar lengths (mean − lower and upper − mean), not the
                    ' limits themselves.
                    dL95SplitBlank = dMeanSplitBlank - dL95SplitBlank
                    dU95SplitBlank = dU95SplitBlank - dMeanSplitBlank
                    'as might expect for log-transformed data (transformed as log(1+n)):
                    'backtransform mean
                    'use lower bound to backtransform lower bound (derived as range from error bar below mean)
                    'use upper bound to backtransform upper bound (derived as range from error bar above mean)
                    ConfidenceInterval(TempLogBlank, iBlankSktCount, dGeoMeanSplitBlank, dLogSDSplitBlank, dGeoL95SplitBlank, dGeoU95SplitBlank)
                    ' Geometric columns are back-transformed from ln(1 + x). With a log mean of
                    ' 1.0 and log limits of 0.5 and 1.5, the geo mean is e − 1 ≈ 1.718. The lower
                    ' bar is 1.718 − (e^0.5 − 1) ≈ 1.070, and the upper bar is (e^1.5 − 1) − 1.718
                    ' ≈ 1.764.
                    dGeoMeanSplitBlank = Math.Exp(dGeoMeanSplitBlank) - 1
                    dGeoL95SplitBlank = dGeoMeanSplitBlank - Math.Exp(dGeoL95SplitBlank) + 1
                    dGeoU95SplitBlank = Math.Exp(dGeoU95SplitBlank) - 1 - dGeoMeanSplitBlank
                End If
                '-------------------------------------------------------------------------------
                'then repeat for TempNonBlank():
                If iNonBlankSktCount = 0 Then
                    dMeanSplitNonBlank = Double.NaN
                    dL95SplitNonBlank = 0
                    dU95SplitNonBlank = 0
                    dSDSplitNonBlank = Double.NaN
                    dGeoMeanSplitNonBlank = Double.NaN
                    dGeoL95SplitNonBlank = 0
                    dGeoU95SplitNonBlank = 0
                    dLogSDSplitNonBlank = Double.NaN
                ElseIf iNonBlankSktCount = 1 Then
                    dMeanSplitNonBlank = TempNonBlank(1)
                    dL95SplitNonBlank = Double.NaN
                    dU95SplitNonBlank = Double.NaN
                    dSDSplitNonBlank = Double.NaN
                    dGeoMeanSplitNonBlank = TempNonBlank(1)
                    dGeoL95SplitNonBlank = Double.NaN
                    dGeoU95SplitNonBlank = Double.NaN
                    dLogSDSplitNonBlank = TempLogNonBlank(1)
                Else
                    ConfidenceInterval(TempNonBlank, iNonBlankSktCount, dMeanSplitNonBlank, dSDSplitNonBlank, dL95SplitNonBlank, dU95SplitNonBlank)
                    dL95SplitNonBlank = dMeanSplitNonBlank - dL95SplitNonBlank
                    dU95SplitNonBlank = dU95SplitNonBlank - dMeanSplitNonBlank
                    'as might expect for log-transformed data (transformed as log(1+n)):
                    'backtransform mean
                    'use lower bound to backtransform lower bound (derived as range from error bar below mean)
                    'use upper bound to backtransform upper bound (derived as range from error bar above mean)
                    ConfidenceInterval(TempLogNonBlank, iNonBlankSktCount, dGeoMeanSplitNonBlank, dLogSDSplitNonBlank, dGeoL95SplitNonBlank, dGeoU95SplitNonBlank)
                    dGeoMeanSplitNonBlank = Math.Exp(dGeoMeanSplitNonBlank) - 1
                    dGeoL95SplitNonBlank = dGeoMeanSplitNonBlank - Math.Exp(dGeoL95SplitNonBlank) + 1
                    dGeoU95SplitNonBlank = Math.Exp(dGeoU95SplitNonBlank) - 1 - dGeoMeanSplitNonBlank
                End If
                '-------------------------------------------------------------------------------

                'write split variable and its statistics
                sw.Write(sSV(iSplitMark) & vbTab & iNonBlankSktCount & vbTab & Format(dMeanSplitNonBlank, "0.000000") & vbTab & Format(dL95SplitNonBlank, "0.000000") & vbTab & Format(dU95SplitNonBlank, "0.000000") & vbTab & Format(dSDSplitNonBlank, "0.000000") & vbTab & Format(dGeoMeanSplitNonBlank, "0.000000") & vbTab & Format(dGeoL95SplitNonBlank, "0.000000") & vbTab & Format(dGeoU95SplitNonBlank, "0.000000") & vbTab & Format(dLogSDSplitNonBlank, "0.000000"))
                sw.WriteLine(vbTab & iBlankSktCount & vbTab & Format(dMeanSplitBlank, "0.000000") & vbTab & Format(dL95SplitBlank, "0.000000") & vbTab & Format(dU95SplitBlank, "0.000000") & vbTab & Format(dSDSplitBlank, "0.000000") & vbTab & Format(dGeoMeanSplitBlank, "0.000000") & vbTab & Format(dGeoL95SplitBlank, "0.000000") & vbTab & Format(dGeoU95SplitBlank, "0.000000") & vbTab & Format(dLogSDSplitBlank, "0.000000"))

            Next iSplitMark
            sw.WriteLine()
        Next c

        sw.Close()

    End Sub

    ''' <summary>
    ''' Every value other than 0, including negatives and NaN, becomes 1.
    ''' </summary>
    Public Sub ConvertNonZeroValuesTo1(ByRef fData() As Double, ByVal iFirst As Int32, ByVal iLast As Int32)

        Dim I As Int32
        For I = iFirst To iLast
            If Not fData(I) = 0 Then
                fData(I) = 1
            End If
        Next I

    End Sub

    ''' <summary>
    ''' Share-weighted average of the estimates, with lower and upper error lengths averaged
    ''' separately and linearly so that asymmetry is kept. fShare is expected to sum to 1. Example:
    ''' shares 0.5 and 0.5 with 10 (8, 13) and 20 (17, 22) give 15 (12.5, 17.5).
    ''' </summary>
    Public Sub AverageConfidenceIntervals(ByRef fEstimate() As Double, ByRef fLower() As Double, ByRef fUpper() As Double, ByRef fShare() As Double, ByVal iFirst As Int32, ByVal iLast As Int32, ByRef fOverallEstimate As Double, ByRef fOverallLower As Double, ByRef fOverallUpper As Double)

        If iFirst > iLast Then
            fOverallEstimate = Double.NaN
            fOverallLower = Double.NaN
            fOverallUpper = Double.NaN
            Exit Sub
        ElseIf iFirst = iLast Then
            fOverallEstimate = fEstimate(iFirst)
            fOverallLower = fLower(iFirst)
            fOverallUpper = fUpper(iFirst)
            Exit Sub
        End If

        'e.g. we have generated mean & 95% CI for each of 15 subsets:
        'for instance the mean & 95CI of 15 subjects,
        fOverallEstimate = fShare(iFirst) * fEstimate(iFirst)
        Dim I As Int32
        Dim dOverallError1 As Double = fShare(iFirst) * (fEstimate(iFirst) - fLower(iFirst))
        Dim dOverallError2 As Double = fShare(iFirst) * (fUpper(iFirst) - fEstimate(iFirst))
        For I = iFirst + 1 To iLast
            fOverallEstimate = fOverallEstimate + fShare(I) * fEstimate(I)
            dOverallError1 = dOverallError1 + fShare(I) * (fEstimate(I) - fLower(I))
            dOverallError2 = dOverallError2 + fShare(I) * (fUpper(I) - fEstimate(I))
        Next I
        fOverallLower = fOverallEstimate - dOverallError1
        fOverallUpper = fOverallEstimate + dOverallError2

    End Sub

    Public Sub BootstrapConfidenceIntervalsForGroupsPrintHeader(ByRef swOut As StreamWriter)
        swOut.WriteLine("File" & vbTab & _
                        "Group" & vbTab & _
                        "N" & vbTab & _
                        "Mean" & vbTab & _
                        "SD" & vbTab & _
                        "Skewness" & vbTab & _
                        "ExcessKurtosis" & vbTab & _
                        "Lower95Formula" & vbTab & _
                        "Upper95Formula" & vbTab & _
                        "Lower95Bootstrap" & vbTab & _
                        "Upper95Bootstrap")
    End Sub
    ''' <summary>
    ''' Output rows follow the column order of BootstrapConfidenceIntervalsForGroupsPrintHeader, so
    ''' the two must be kept in step.
    ''' </summary>
    Public Sub BootstrapConfidenceIntervalsForGroups(ByRef sFile As String, ByVal iDataCol As Int32, ByVal iFirstCol As Int32, ByVal iSecondCol As Int32, ByVal bLogTransform As Boolean, ByRef sSaveFile As String)
        'assumes a header line for sFile

        Dim swOut As New StreamWriter(sSaveFile)

        BootstrapConfidenceIntervalsForGroupsPrintHeader(swOut)

        BootstrapConfidenceIntervalsForGroups(sFile, iDataCol, iFirstCol, iSecondCol, bLogTransform, swOut)

        swOut.Close()

    End Sub
    Public Sub BootstrapConfidenceIntervalsForGroupsAllFiles(ByRef sFolder() As String, ByVal iDataCol As Int32, ByVal iFirstCol As Int32, ByVal iSecondCol As Int32, ByVal bLogTransform As Boolean, ByRef sSaveFile As String, ByRef frmSearch As Form)

        Dim swOut As New StreamWriter(sSaveFile)

        BootstrapConfidenceIntervalsForGroupsPrintHeader(swOut)

        Dim I As Int32
        For I = 0 To UBound(sFolder)
            ' Shows progress in the form's title as "position/total path".
            frmSearch.Text = I + 1 & "/" & UBound(sFolder) + 1 & " " & sFolder(I)
            Application.DoEvents()
            BootstrapConfidenceIntervalsForGroups(sFolder(I), iDataCol, iFirstCol, iSecondCol, bLogTransform, swOut)
        Next I

        swOut.Close()

    End Sub
    ''' <summary>
    ''' Column numbers here are 0-based field positions. For each group, both the formula interval
    ''' and a 1000-iteration percentile bootstrap are written. The bootstrap routine overwrites
    ''' fMean with the same plain mean.
    ''' </summary>
    Private Sub BootstrapConfidenceIntervalsForGroups(ByRef sFile As String, ByVal iDataCol As Int32, ByVal iFirstCol As Int32, ByVal iSecondCol As Int32, ByVal bLogTransform As Boolean, ByRef swOut As StreamWriter)

        'assumes a header line for sFile

        Dim sGroupName() As String, iGroupCount As Int32, iGroup() As Int32, iDataCount As Int32, fData() As Double
        ReadDataIntoGroups(sFile, iDataCol, iFirstCol, iSecondCol, bLogTransform, sGroupName, iGroupCount, iGroup, iDataCount, fData)

        Dim I As Int32, J As Int32
        Dim fMean As Double, fSD As Double, fTheoLower95 As Double, fTheoUpper95 As Double
        Dim fBootLower95 As Double, fBootUpper95 As Double
        Dim fSkewness As Double, fExcessKurtosis As Double
        Dim [iN] As Int32

        'get groupwise confidence intervals etc.
        Dim fGroupData(iDataCount) As Double

        For I = 1 To iGroupCount
            [iN] = 0
            'load into fGroupData()
            For J = 1 To iDataCount
                If iGroup(J) = I Then
                    [iN] += 1
                    fGroupData([iN]) = fData(J)
                End If
            Next J


            ' fGroupData is reused across groups; only elements 1..iN hold the current group.
            ConfidenceInterval(fGroupData, [iN], fMean, fSD, fTheoLower95, fTheoUpper95)
            BootStrapMeanConfidenceInterval(fGroupData, [iN], 0.05, 1000, fMean, fBootLower95, fBootUpper95)

            ' A group of one gets skewness 0 and excess kurtosis −3, because both routines return
            ' early for a single element.
            fSkewness = f_SampleSkewness(fGroupData, fMean, fSD, 1, [iN])
            fExcessKurtosis = f_SampleKurtosisExcess(fGroupData, fMean, fSD, 1, [iN])

            'print extracted data for group
            swOut.WriteLine(sFile & vbTab & _
                            sGroupName(I) & vbTab & _
                            [iN] & vbTab & _
                            Format(fMean, "0.000000") & vbTab & _
                            Format(fSD, "0.000000") & vbTab & _
                            Format(fSkewness, "0.000000") & vbTab & _
                            Format(fExcessKurtosis, "0.000000") & vbTab & _
                            Format(fTheoLower95, "0.000000") & vbTab & _
                            Format(fTheoUpper95, "0.000000") & vbTab & _
                            Format(fBootLower95, "0.000000") & vbTab & _
                            Format(fBootUpper95, "0.000000"))

        Next I
    End Sub

    ''' <summary>
    ''' The first line is always skipped as a header. A negative iFirstCol puts everything in the
    ''' group "All". Otherwise the group key is column iFirstCol, or "first|second" when iSecondCol
    ''' is also given, so a "|" inside a value can merge different pairs. Rows need not be
    ''' contiguous by group.
    ''' </summary>
    Private Sub ReadDataIntoGroups(ByRef sFile As String, ByVal iDataCol As Int32, ByVal iFirstCol As Int32, ByVal iSecondCol As Int32, ByVal bLogTransform As Boolean, ByRef sGroupName() As String, ByRef iGroupCount As Int32, ByRef iGroup() As Int32, ByRef iDataCount As Int32, ByRef fData() As Double)

        'Entries in original data are not in contiguous groups.

        iDataCount = i_CountLinesInFile(sFile, False)
        Application.DoEvents()

        ReDim iGroup(iDataCount), fData(iDataCount)
        iDataCount = 0
        iGroupCount = 0
        Dim sr As New StreamReader(sFile)
        Dim s As String
        Dim sb() As String
        s = sr.ReadLine
        If Not s Is Nothing Then
            s = sr.ReadLine
        End If

        If iFirstCol < 0 Then
            'no grouping -> load all into group 1
            iGroupCount = 1
            ReDim sGroupName(1)
            sGroupName(1) = "All"
            Do Until s Is Nothing
                sb = s.Split(vbTab)
                If Not UBound(sb) < iDataCol Then
                    Try
                        iDataCount = iDataCount + 1
                        fData(iDataCount) = Val(sb(iDataCol))
                        iGroup(iDataCount) = 1
                    Catch ex As Exception
                        iDataCount = iDataCount - 1
                    End Try
                End If
                s = sr.ReadLine
            Loop

        ElseIf iSecondCol < 0 Then
            Dim iStart As Int32 = 1000
            ReDim sGroupName(iStart)
            Dim iTrieTerm(iStart) As Int32
            Dim iTrieCount(iStart) As Int32
            Dim iGroupPos As Int32

            Do Until s Is Nothing
                sb = s.Split(vbTab)
                If Not UBound(sb) < iDataCol Then
                    Try
                        'load data
                        iDataCount += 1
                        fData(iDataCount) = Val(sb(iDataCol))

                        'set up groups
                        If iGroupCount = iStart Then
                            ' The group arrays grow before the trie call can add a new entry.
                            iStart = iStart * 2
                            ReDim Preserve sGroupName(iStart), iTrieTerm(iStart), iTrieCount(iStart)
                        End If
                        iGroupPos = i_GetTriePositionForString(sb(iFirstCol), sGroupName, iTrieTerm, iTrieCount, iGroupCount, False)
                        iGroup(iDataCount) = iGroupPos

                    Catch ex As Exception
                        ' Val does not throw on text (it returns 0), so this Catch mainly drops
                        ' rows that lack the group column. The decrement lets the next row reuse
                        ' the slot.
                        iDataCount = iDataCount - 1
                    End Try
                End If
                s = sr.ReadLine
            Loop

        Else
            Dim iStart As Int32 = 1000
            ReDim sGroupName(iStart)
            Dim iTrieTerm(iStart) As Int32
            Dim iTrieCount(iStart) As Int32
            Dim iGroupPos As Int32

            Do Until s Is Nothing
                sb = s.Split(vbTab)
                If Not UBound(sb) < iDataCol Then
                    Try
                        'load data
                        iDataCount += 1
                        fData(iDataCount) = Val(sb(iDataCol))

                        'set up groups
                        If iGroupCount = iStart Then
                            iStart = iStart * 2
                            ReDim Preserve sGroupName(iStart), iTrieTerm(iStart), iTrieCount(iStart)
                        End If
                        iGroupPos = i_GetTriePositionForString(sb(iFirstCol) & "|" & sb(iSecondCol), sGroupName, iTrieTerm, iTrieCount, iGroupCount, False)
                        iGroup(iDataCount) = iGroupPos

                    Catch ex As Exception
                        iDataCount = iDataCount - 1
                    End Try
                End If
                s = sr.ReadLine
            Loop
        End If

        sr.Close()
        Application.DoEvents()

        If bLogTransform Then
            'data transformation
            Dim I As Int32
            For I = 1 To iDataCount
                ' ln(1 + x) keeps zeros finite. Values of −1 or less give −∞ or NaN.
                fData(I) = Math.Log(1 + fData(I))
            Next I
        End If


    End Sub


    ''' <summary>
    ''' Parses a tab-separated descriptives export. A line with a first cell starts a new first
    ''' variable and takes its mean from column 4. A line with only a second cell starts a new
    ''' second variable. The lower bound is recognised by the labels in columns 2 and 3. The next
    ''' "Upper Bound" line writes one output row and clears both bounds, so an upper bound with no
    ''' preceding lower bound is ignored.
    ''' </summary>
    Public Sub ExtractSPSSDescriptives(ByRef sDescriptivesFile As String, ByRef sSaveFile As String)

        Dim s As String
        Dim sb() As String
        Dim sFirstVar As String, sSecondVar As String, sMean As String, sLowerBound95 As String, sUpperBound95 As String

        Dim sr As New StreamReader(sDescriptivesFile)
        Dim sw As New StreamWriter(sSaveFile)

        sw.WriteLine("FirstVar" & vbTab & "SecondVar" & vbTab & "Mean" & vbTab & "Lower95" & vbTab & "Upper95" & vbTab & "All")

        s = sr.ReadLine
        While Not s Is Nothing
            If Not s = "" Then
                If Not s.IndexOf(vbTab) < 0 Then
                    sb = s.Split(vbTab)

                    If Not sb(0) = "" AndAlso Not UBound(sb) < 4 Then
                        sFirstVar = sb(0)
                        sSecondVar = sb(1)
                        sMean = sb(4)
                        sLowerBound95 = ""
                        sUpperBound95 = ""
                    Else
                        If UBound(sb) >= 2 AndAlso Not sb(1) = "" Then
                            sSecondVar = sb(1)
                            If UBound(sb) >= 4 Then sMean = sb(4) Else sMean = ""
                        End If
                    End If

                    If Not UBound(sb) < 4 Then
                        If sb(2) = "95% Confidence Interval for Mean" AndAlso sb(3) = "Lower Bound" Then
                            sLowerBound95 = sb(4)
                        ElseIf sb(3) = "Upper Bound" AndAlso Not sLowerBound95 = "" Then
                            sUpperBound95 = sb(4)

                            ' The last column repeats the numbers as "mean (lower, upper)" text.
                            sw.WriteLine(sFirstVar & vbTab & sSecondVar & vbTab & sMean & vbTab & sLowerBound95 & vbTab & sUpperBound95 & vbTab & sMean & " (" & sLowerBound95 & ", " & sUpperBound95 & ")")
                            sLowerBound95 = ""
                            sUpperBound95 = ""
                        End If
                    End If

                End If
            End If
            s = sr.ReadLine
        End While

        sr.Close()
        sw.Close()

    End Sub

    ''' <summary>
    ''' The output path is sMendelFile without its extension plus a fixed suffix.
    ''' </summary>
    Public Sub CorrelateJournalIssuesByDate(ByRef sMendelFile As String, ByRef sScopusFile As String)

        Dim sScopusArticleID() As String
        Dim sScopusArticleJournalIssue() As String
        Dim sScopusDates() As String
        Dim iScopusData(,) As Int32
        Dim iScopusDatesCount, iScopusDataCount As Int32

        ReadJournalIssuesAndDates(sScopusFile, sScopusArticleID, sScopusArticleJournalIssue, sScopusDates, iScopusData, iScopusDatesCount, iScopusDataCount)

        Dim sMendeleyArticleID() As String
        Dim sMendeleyArticleJournalIssue() As String
        Dim sMendeleyDates() As String
        Dim iMendeleyData(,) As Int32
        Dim iMendeleyDatesCount, iMendeleyDataCount As Int32

        ReadJournalIssuesAndDates(sMendelFile, sMendeleyArticleID, sMendeleyArticleJournalIssue, sMendeleyDates, iMendeleyData, iMendeleyDatesCount, iMendeleyDataCount)

        Dim sMatchedOutputFile As String
        sMatchedOutputFile = s_ChopFileNameExtension(sMendelFile) & "ScopusCor.txt"

        CorrelateJournalIssuesByDates(sScopusArticleID, sScopusArticleJournalIssue, sScopusDates, iScopusData, iScopusDatesCount, iScopusDataCount, sMendeleyArticleID, sMendeleyArticleJournalIssue, sMendeleyDates, iMendeleyData, iMendeleyDatesCount, iMendeleyDataCount, sMatchedOutputFile)

    End Sub
    Private Sub CorrelateJournalIssuesByDates(ByRef sScopusArticleID() As String, ByRef sScopusArticleJournalIssue() As String, ByRef sScopusDates() As String, ByRef iScopusData(,) As Int32, ByRef iScopusDatesCount As Int32, ByRef iScopusDataCount As Int32, ByRef sMendeleyArticleID() As String, ByRef sMendeleyArticleJournalIssue() As String, ByRef sMendeleyDates() As String, ByRef iMendeleyData(,) As Int32, ByRef iMendeleyDatesCount As Int32, ByRef iMendeleyDataCount As Int32, ByRef sOutputFile As String)

        Dim swOutput As New StreamWriter(sOutputFile)

        'get journal isue array position links - match articleJournal position numbers
        Dim I, J, K, iSubscriptLength, iScopusMatchesCount As Int32
        Dim iScopusJournalPosition(iScopusDataCount) As Int32
        Dim sScopusJournals(iScopusDataCount) As String
        Dim iScopusJournalSubscript(iScopusDataCount), iScopusJournalFirstCount(iScopusDataCount), iScopusJournalRecordCount(iScopusDataCount), iScopusLinkCount As Int32
        For I = 1 To iScopusDataCount
            iScopusJournalPosition(I) = i_GetTriePositionForStringAndRecordCount(sScopusArticleJournalIssue(I), 1, sScopusJournals, iScopusJournalRecordCount, iScopusJournalSubscript, iScopusJournalFirstCount, iScopusLinkCount)
        Next I

        'best to go through creating iScopusMatch one at a time to allow for missing/misspelled dates (don't use a 'join table')
        Dim iScopusOut(iScopusDatesCount, iScopusDataCount), iMendeleyOut(iScopusDatesCount, iScopusDataCount), iScopus(iScopusDataCount), iMendeley(iScopusDataCount) As Int32

        'write column titles
        swOutput.Write("Journal/Issue/Part correlation" & vbTab & "SampleSize")
        For I = 1 To iScopusDatesCount
            swOutput.Write(vbTab & sScopusDates(I))
        Next I
        swOutput.WriteLine()

        'for each journal
        For J = 1 To iScopusLinkCount

            swOutput.Write(sScopusJournals(J) & vbTab & iScopusJournalRecordCount(J))

            ' Keys with 2 or fewer records get only their name and count on the line.
            If iScopusJournalRecordCount(J) > 2 Then
                'if have enough data

                'start with date 1 and look for all Mendeley matches (note that have to search thru Mendeley to get all matches, e.g. many Mendeley to one Scopus)
                K = 0

                For I = 1 To iScopusDataCount
                    If iScopusJournalPosition(I) = J Then
                        K += 1
                        'data here represents the # of double hyphen articles
                        For iSubscriptLength = 1 To iScopusDatesCount
                            iScopusOut(iSubscriptLength, K) = iScopusData(I, iSubscriptLength)
                            iMendeleyOut(iSubscriptLength, K) = iMendeleyData(I, iSubscriptLength)
                        Next iSubscriptLength
                    End If
                Next I

                'for each date
                For iSubscriptLength = 1 To iScopusDatesCount
                    iScopusMatchesCount = 0
                    For I = 1 To K
                        ' A negative value in the first input drops the pair. A negative value in
                        ' the second input is treated as 0 instead.
                        If Not iScopusOut(iSubscriptLength, I) < 0 Then
                            iScopusMatchesCount += 1
                            iScopus(iScopusMatchesCount) = iScopusOut(iSubscriptLength, I)
                            iMendeley(iScopusMatchesCount) = iMendeleyOut(iSubscriptLength, I)
                            If iMendeley(iScopusMatchesCount) < 0 Then iMendeley(iScopusMatchesCount) = 0
                        End If
                    Next I
                    ' At least 3 pairs are needed for a value; otherwise "NA" is written.
                    If iScopusMatchesCount > 2 Then
                        swOutput.Write(vbTab & Format(f_SpearmanCorrelation(iScopus, iMendeley, iScopusMatchesCount), "0.000"))
                    Else
                        swOutput.Write(vbTab & "NA")
                    End If
                Next iSubscriptLength

            End If

            swOutput.WriteLine()

        Next J

        swOutput.Close()

    End Sub
    ''' <summary>
    ''' The first line must be a header. Date columns are those whose header has "-16" or "-17" as
    ''' its last three characters, and their values go into iData(row, n), with n counting date
    ''' columns from 1. The key joins columns 3 to 6 with "|", with column 3 lowercased, so each
    ''' data line needs at least 7 fields. Empty cells read as 0.
    ''' </summary>
    Private Sub ReadJournalIssuesAndDates(ByRef sScopusOrMendeleyTabSepFile As String, ByRef sArticleID() As String, ByRef sArticleJournalIssue() As String, ByRef sDates() As String, ByRef iData(,) As Int32, ByRef iDatesCount As Int32, ByRef iDataCount As Int32)

        'fill vectors and data table:
        Dim oInput As StreamReader
        oInput = New StreamReader(sScopusOrMendeleyTabSepFile)
        Dim s As String
        s = oInput.ReadLine() 'heading of Scopus data table
        Dim sSp() As String
        sSp = s.Split(vbTab)

        iDataCount = i_CountLinesInFile(sScopusOrMendeleyTabSepFile, False)

        ReDim Preserve sDates(UBound(sSp))
        Dim iSelVar(UBound(sSp)) As Boolean
        iDatesCount = 0
        Dim I As Int32
        For I = 0 To UBound(sSp)
            If sSp(I).EndsWith("-16", StringComparison.Ordinal) OrElse sSp(I).EndsWith("-17", StringComparison.Ordinal) Then
                iSelVar(I) = True
                iDatesCount += 1
                sDates(iDatesCount) = sSp(I)
            Else
                iSelVar(I) = False
            End If
        Next I

        ReDim Preserve sArticleID(iDataCount), sArticleJournalIssue(iDataCount), iData(iDataCount, UBound(sSp))

        s = oInput.ReadLine()
        Dim J As Int32
        iDataCount = 0
        Do Until s Is Nothing
            If Not s = "" Then
                sSp = s.Split(vbTab)
                J = 0
                iDataCount += 1
                sArticleID(iDataCount) = sSp(0) 'article id's not necessarily distinct
                ' This single replacement makes two spellings of one name produce the same key.
                sArticleJournalIssue(iDataCount) = sSp(3).ToLower().Replace("library & information science research", "library and information science research") & "|" & sSp(4) & "|" & sSp(5) & "|" & sSp(6)
                For I = 1 To UBound(sSp)
                    If iSelVar(I) Then
                        J += 1
                        iData(iDataCount, J) = Val(sSp(I))
                    End If
                Next I
            End If
            s = oInput.ReadLine
        Loop
        oInput.Close()
    End Sub


    Public Function f_SampleStandardDeviation(ByRef iArr() As Int32, ByRef fMean As Double, ByVal iArrFirst As Int32, ByVal iArrLast As Int32) As Double

        'Division by iCount(=iArrLast - iArrFirst) [rather than iCount-1(=iArrFirst-iArrLast)] reprsents the fact that MEAN has been calculated first and is the EXPECTED value
        'that is used to calculate STANDARD DEVIATION. (Here we divide by degrees of freedom.)
        '(Also differs from (iCount-1) in low sample sizes.)

        Dim I As Int32
        If iArrLast <= iArrFirst Then Return 0
        f_SampleStandardDeviation = (iArr(iArrFirst) - fMean) ^ 2
        For I = iArrFirst + 1 To iArrLast
            f_SampleStandardDeviation = f_SampleStandardDeviation + (iArr(I) - fMean) ^ 2
        Next I
        Return Math.Sqrt(f_SampleStandardDeviation / (iArrLast - iArrFirst))

    End Function
    Public Function f_GeometricMean1(ByRef iArr() As Int32, ByVal iArrFirst As Int32, ByVal iArrLast As Int32) As Double

        '1 is added to every value before transforming, and 1 is subtracted from the returned geo mean
        Try

            Dim I As Int32

            f_GeometricMean1 = Math.Log(iArr(iArrFirst) + 1)

            For I = iArrFirst + 1 To iArrLast
                f_GeometricMean1 = f_GeometricMean1 + Math.Log(iArr(I) + 1)
            Next I
            Return Math.Exp(f_GeometricMean1 / (iArrLast - iArrFirst + 1)) - 1

        Catch ex As Exception

            Return -1 '(negative gm is impossible) - negative signals fault

        End Try

    End Function

    ''' <summary>
    ''' iColNumber arrives 1-based. Only a cell that is exactly "0" after trimming counts as zero,
    ''' so "0.0" and negatives count in neither tally yet still count in iNonNullValidCols. iLines
    ''' counts non-empty lines after any header.
    ''' </summary>
    Public Sub CountZerosInFile(ByRef sFilename As String, ByVal iColNumber As Int32, ByVal bSkipHeaderLine As Boolean, ByRef iZerosCount As Int32, ByRef iPositiveCount As Int32, ByRef iValidCols As Int32, ByRef iNonNullValidCols As Int32, ByRef iLines As Int32)

        iColNumber -= 1
        iZerosCount = 0
        iPositiveCount = 0
        iValidCols = 0
        iNonNullValidCols = 0
        iLines = 0

        Dim sr As New StreamReader(sFilename)
        Dim s As String
        Dim sb() As String
        s = sr.ReadLine
        If bSkipHeaderLine AndAlso s IsNot Nothing Then
            s = sr.ReadLine
        End If
        Do Until s Is Nothing

            If Not s = "" Then
                iLines += 1
                sb = s.Split(vbTab)
                If UBound(sb) < iColNumber Then GoTo NextLine
                iValidCols += 1

                If Not sb(iColNumber) = "" Then
                    Try
                        If sb(iColNumber).Trim = "0" Then
                            iZerosCount += 1
                        ElseIf Val(sb(iColNumber)) > 0 Then
                            iPositiveCount += 1
                        End If
                        iNonNullValidCols += 1
                    Catch ex As Exception
                    End Try
                End If
            End If
NextLine:
            s = sr.ReadLine
        Loop

        sr.Close()

    End Sub

    ''' <summary>
    ''' Returns the most common number of tabs per line, which is fields − 1. Ties go to the smaller
    ''' count. Lines with more than 10001 fields are ignored, and an empty file returns 0.
    ''' </summary>
    Public Function i_MostCommonColumnCountInFileZI(ByRef sFilename As String) As Int32

        Dim sr As New StreamReader(sFilename)
        Dim s As String
        Dim sb() As String
        Dim iLinesPerTabCount(10000) As Int32

        s = sr.ReadLine
        Do Until s Is Nothing
            If Not s = "" Then
                sb = s.Split(vbTab)
                If UBound(sb) <= 10000 Then
                    iLinesPerTabCount(UBound(sb)) += 1
                End If
            End If
            s = sr.ReadLine
        Loop
        sr.Close()

        Dim I, iFreq, iRet As Int32
        For I = 0 To 10000
            If iLinesPerTabCount(I) > iFreq Then
                iRet = I
                iFreq = iLinesPerTabCount(I)
            End If
        Next I

        Return iRet

    End Function

    ''' <summary>
    ''' iCol arrives 1-based. Empty lines and lines without the column are dropped, and a flagged
    ''' header is copied first. Keys are rounded to Int32 before sorting.
    ''' </summary>
    Public Sub SortFileOnColumnIntegers(ByRef sInputFile As String, ByVal iCol As Int32, ByVal bContainsHeader As Boolean, ByVal bSortAscending As Boolean, ByRef sOutputFile As String)

        Dim iLineCount As Int32 = i_CountLinesInFile(sInputFile, False) + 1 'to allow for a column header
        iCol -= 1

        Dim sLine(iLineCount) As String, s As String, sb() As String
        Dim iVal(iLineCount) As Int32, iIndex(iLineCount) As Int32
        Dim R As Int32
        Dim sr As New StreamReader(sInputFile)
        Dim sw As New StreamWriter(sOutputFile)

        'write col headers if necessary 
        s = sr.ReadLine
        If s IsNot Nothing AndAlso bContainsHeader Then
            sw.WriteLine(s)
            s = sr.ReadLine
        End If

        'load arrays
        Do Until s Is Nothing
            If Not s = "" Then
                sb = s.Split(vbTab)
                If UBound(sb) < iCol Then GoTo NextLine
                R += 1
                sLine(R) = s
                iVal(R) = Val(sb(iCol))
                iIndex(R) = R
            End If
NextLine:
            s = sr.ReadLine
        Loop
        sr.Close()

        'sort numbers -> write to file - faster & less memory demanding than reading into array first, 2 column indexes etc.
        SortAndWrite(sLine, iVal, iIndex, R, bSortAscending, sw)

        sw.Close()

    End Sub
    ''' <summary>
    ''' Descending output walks the ascending order backwards, so lines with equal keys also come
    ''' out reversed.
    ''' </summary>
    Public Sub SortAndWrite(ByRef sLines() As String, ByRef iColValue() As Int32, ByRef iColIndex() As Int32, ByRef iLineCount As Int32, ByVal bSortAscending As Boolean, ByRef swOut As StreamWriter)
        Dim I As Int32
        Sort.QuickSortNumbersViaIndex(iColValue, iColIndex, 1, iLineCount)
        If bSortAscending Then
            For I = 1 To iLineCount
                swOut.WriteLine(sLines(iColIndex(I)))
            Next I
        Else
            For I = iLineCount To 1 Step -1
                swOut.WriteLine(sLines(iColIndex(I)))
            Next I
        End If
    End Sub

    ''' <summary>
    ''' Column numbers are 0-based field positions, and labels are integers. Negative labels are
    ''' ignored, and the totals arrays grow to label + 1000 when needed. With iBinSize of 1 or less,
    ''' one row is written per label present; otherwise lines are grouped into bins of at least
    ''' iBinSize.
    ''' </summary>
    Public Sub CalculateDataAveragePerLabelAnd95Limits(ByRef sInputFile As String, ByVal iColData As Int32, ByVal iColLbl As Int32, ByVal iBinSize As Int32, ByRef sSaveFile As String)

        ' array of totals
        Dim iTotalsDimension As Int32 = 1000
        Dim dMin(iTotalsDimension) As Double '1-based to be consistent with lbl
        Dim dMax(iTotalsDimension) As Double
        Dim dTot(iTotalsDimension) As Double
        Dim iCount(iTotalsDimension) As Int32
        Dim iLabel As Int32, dValue As Double

        ' local variables
        Dim I As Int32, iLineCount As Int32, sLine() As String, iMaxColumn As Int32
        iLineCount = i_CountLinesInFile(sInputFile, False) + 1
        Dim iNewOrder(iLineCount) As Int32, dValue2(iLineCount) As Double
        Dim iCounter As Int32 'counter to index iNewOrder()
        Dim iUpper, iLower95, iUpper95 As Int32, dMedian As Double

        'file work
        Dim sLineString As String
        Dim srInput As StreamReader = New StreamReader(sInputFile)
        Dim oOutput As StreamWriter
        If iColData < iColLbl Then
            iMaxColumn = iColLbl
        Else
            iMaxColumn = iColData
        End If
        sLineString = srInput.ReadLine()
        Do Until sLineString Is Nothing
            If Not sLineString = "" Then
                sLine = sLineString.Split(vbTab)
                If Not UBound(sLine) < iMaxColumn Then
                    iLabel = Val(sLine(iColLbl))
                    If iLabel >= 0 Then
                        If iLabel > iTotalsDimension Then
                            iTotalsDimension = iLabel + 1000
                            ReDim Preserve dMin(iTotalsDimension), dMax(iTotalsDimension), dTot(iTotalsDimension), _
                                iCount(iTotalsDimension)
                        End If
                        dValue = Val(sLine(iColData))
                        ' ---------------------------------------- accumulate totals
                        iCounter += 1
                        iNewOrder(iCounter) = iLabel
                        dValue2(iCounter) = dValue
                        If iCount(iLabel) = 0 Then
                            ' -------------------------------------------- label not encountered before, store first reading here
                            iCount(iLabel) = 1
                            dMin(iLabel) = dValue
                            dMax(iLabel) = dValue
                            dTot(iLabel) = dValue
                        Else
                            iCount(iLabel) += 1
                            If dMin(iLabel) > dValue Then dMin(iLabel) = dValue
                            If dMax(iLabel) < dValue Then dMax(iLabel) = dValue
                            dTot(iLabel) += dValue
                        End If
                    End If
                End If
            End If
            sLineString = srInput.ReadLine()
        Loop
        srInput.Close()

        ' The binned branch below reads iNewOrder as sorted by label, with each dValue2 kept
        ' alongside its label.
        Call Sort.QuickSortNumbersWithNumbers(iNewOrder, dValue2, 1, iCounter)

        oOutput = New StreamWriter(sSaveFile)

        'Deal with binning of consecutive data first
        If iBinSize <= 1 Then
            'print unbinned data
            oOutput.WriteLine("Label" & vbTab & _
                              "Min" & vbTab & _
                              "Max" & vbTab & _
                              "Average" & vbTab & _
                              "N")
            For I = 0 To iTotalsDimension
                If iCount(I) > 0 Then
                    oOutput.WriteLine(I & vbTab & _
                                      Format(dMin(I), "0.000") & vbTab & _
                                      Format(dMax(I), "0.000") & vbTab & _
                                      Format(dTot(I) / iCount(I), "0.000") & vbTab & _
                                      iCount(I))
                End If
            Next I
        Else
            'print binned data
            'headers
            oOutput.WriteLine("Label_Lower" & vbTab & _
                              "Label_Upper" & vbTab & _
                              "Label_Av" & vbTab & _
                              "Min" & vbTab & _
                              "Max" & vbTab & _
                              "Mean" & vbTab & _
                              "Median" & vbTab & _
                              "Lower95" & vbTab & _
                              "Upper95" & vbTab & _
                              "N")
            ' --------------------------------- find the scores
            I = 1
            Do Until I > iCounter
                iUpper = I + iBinSize - 1
                If iUpper > iCounter Then
                    iUpper = iCounter
                Else
                    ' A bin is extended until the label changes, so one label is never split
                    ' across two bins. Bins can therefore be larger than iBinSize.
                    Do Until iUpper > iCounter OrElse Not iNewOrder(iUpper) = iNewOrder(iUpper + 1)
                        iUpper += 1
                    Loop
                End If
                Call Sort.QuickSortNumbers(dValue2, I, iUpper)
                ' These are positions about 5% in from each end of the sorted bin. For a bin from
                ' 1 to 21, Int(1 + 20 × 0.05) = 2 and Int(21 − 1 + 0.5) = 20.
                iLower95 = Int(I + (iUpper - I) * 0.05)
                iUpper95 = Int(iUpper - (iUpper - I) * 0.05 + 0.5)
                ' dTot(0) is reused as scratch space for the bin total; per-label totals are not
                ' printed in this branch.
                dTot(0) = 0
                For iLabel = I To iUpper
                    dTot(0) = dTot(0) + dValue2(iLabel)
                Next iLabel
                ' An odd-length bin has a whole middle position (1..21 gives 11). Even lengths
                ' average the two middle values.
                If (I + iUpper) / 2 = Int((I + iUpper) / 2) Then
                    dMedian = dValue2((I + iUpper) / 2)
                Else
                    dMedian = (dValue2(Int((I + iUpper) / 2)) + dValue2(Int((I + iUpper) / 2) + 1)) / 2
                End If

                oOutput.WriteLine(iNewOrder(I) & vbTab & _
                                  iNewOrder(iUpper) & vbTab & _
                                  Format((iNewOrder(iUpper) + iNewOrder(I)) / 2, "0.0") & vbTab & _
                                  Format(dValue2(I), "0.00") & vbTab & _
                                  Format(dValue2(iUpper), "0.00") & vbTab & _
                                  Format(dTot(0) / (iUpper - I + 1), "0.00") & vbTab & _
                                  Format(dMedian, "0.00") & vbTab & _
                                  Format(dValue2(iLower95), "0.00") & vbTab & _
                                  Format(dValue2(iUpper95), "0.00") & vbTab & _
                                  iUpper - I + 1)
                I = iUpper + 1
            Loop 'of data for binned data
        End If 'of bin type

        oOutput.Close()

    End Sub

    ''' <summary>
    ''' Marks items outside bInSubset so that their iLength values follow the subset's distribution,
    ''' choosing among equal lengths at random. Lengths index the frequency arrays directly, so they
    ''' must be 0 or more. The order comes from sorting Rnd keys, which is a shuffle drawn from
    ''' Rnd's current sequence; no reseeding happens here.
    ''' </summary>
    Public Sub BalancedMatchingSubsetCreateAtRandom(ByRef iLength() As Int32, ByRef bInSubset() As Boolean, ByVal iLengthCount As Int32, ByRef bInLengthMatchingSubset() As Boolean)
        'Creates bInLengthMatchingSubset() which would be matched to bInSubset() in terms of length but which is a subset of bAllLengths()

        Dim iMaxInteger As Int32 = i_MaxInteger(iLength, iLengthCount)

        If bInLengthMatchingSubset Is Nothing OrElse UBound(bInLengthMatchingSubset) < iLengthCount Then
            ReDim bInLengthMatchingSubset(iLengthCount)
        End If

        Dim iSubsetFreq(iMaxInteger) As Int32
        Dim iMatchingFreq(iMaxInteger) As Int32

        Dim iSubsetCount As Int32, iMatchingCount As Int32
        MakeFrequencyTableBySubset(iLength, bInSubset, iLengthCount, bInLengthMatchingSubset, iSubsetFreq, iMatchingFreq, iSubsetCount, iMatchingCount)
        MatchFrequencyTableBySubset(iMaxInteger, iSubsetFreq, iMatchingFreq, iSubsetCount, iMatchingCount)

        'can now populate bInLengthMatchingSubset at random
        Dim iArrangedLength(iLengthCount) As Int32, fArrangedLength(iLengthCount) As Double, I, J As Int32
        For I = 1 To iLengthCount
            iArrangedLength(I) = I
            fArrangedLength(I) = Rnd()
        Next I
        Call Sort.QuickSortDoubleViaIndex(fArrangedLength, iArrangedLength, 1, iLengthCount)
        For I = 1 To iLengthCount
            J = iArrangedLength(I)
            ' Subset members are never marked. Once a length's quota is used up, further items of
            ' that length are skipped.
            If bInSubset(J) OrElse iMatchingFreq(iLength(J)) < 1 Then
                bInLengthMatchingSubset(J) = False
            Else
                bInLengthMatchingSubset(J) = True
                iMatchingFreq(iLength(J)) -= 1
            End If
        Next

    End Sub

    Public Sub MatchFrequencyTableBySubset(ByVal iMaxInteger As Int32, ByRef iSubsetFreq() As Int32, ByRef iMatchingFreq() As Int32, ByRef iSubsetCount As Int32, ByRef iMatchingCount As Int32)

        'Takes two frequency tables of intgers and reduces the frequencies in iMatchingFreq(), so that at the end not only
        'the shape of iMatchingFreq() matches that of iSubsetFreq() but also both have the same number.
        'For instance you can make a matching frequency table by size that has the same sizes as another set of objects that you want to match,
        'without producing too many or losing too few.

        'e.g
        'Size    subset_freq matching_freq   new matching_freq
        '1       6           10              7
        '2       5           8               6
        '3       9           7               7
        '4       1           5               2
        'Total   21          31              22

        'e.g if a subset frequency table shows
        'number   freq
        '1          6     6/21=0.2857 proportion 1
        '2          5     5.21=0.1524
        '3          9     9/21=0.4286
        '4          1     1/21=0.0476
        'and a matching frequency table shows
        'number   freq
        '1         10     10/31=0.3226 proportion 2
        '2          8      8/31=0.2581
        '3          7      7/31=0.2258
        '4          5      5/31=0.1613
        'subtract proportion 1 from proportion 2 for each number (i.e. x/y of subset and matching, take x of subset away from y of matching):
        'number  prop_1-prop_2
        '1       0.0369
        '2       0.1057
        '-0.2169 (no adjustment necessary)
        '0.1144
        'Then calculate mismatch by multiplying by 31 and the first two results were 1.1439 & 3.2767. Just assume that mismatch
        'is 1 & 3, and take 1 off 10 and 3 off 8: the new matching frequencies are 7, 6, 7 & 2.

        Dim iSubsetLessThanFreq As Int32, iMatchingLessThanFreq As Int32, I As Int32
        Dim fPropDiff As Double, iMismatch As Int32

        ' iSubsetCount must be at least 1 because it divides the subset proportion below.
        If iSubsetCount < 1 OrElse iMatchingCount < 0 Then Exit Sub

        For I = 1 To iMaxInteger
            iSubsetLessThanFreq += iSubsetFreq(I)
            iMatchingLessThanFreq += iMatchingFreq(I)
            'calculate the disparity in proportions
            fPropDiff = (iMatchingLessThanFreq / iMatchingCount) - (iSubsetLessThanFreq / iSubsetCount)
            If fPropDiff > 0 Then
                'the frequencies in iMatchingFreq < iSubsetFreq need adjustment
                'calculate how many we need to take off which equals the disparity in proportions
                'multiplied by the matching total
                iMismatch = fPropDiff * iMatchingCount
                ' If the computed mismatch is larger than what is left at this size, nothing is
                ' removed here at all, not even part of it. The surplus stays in the cumulative
                ' totals and is weighed again at the next size.
                If iMismatch > 0 AndAlso Not iMismatch > iMatchingFreq(I) Then
                    'take off mismatch from this point on
                    iMatchingFreq(I) -= iMismatch
                    iMatchingLessThanFreq -= iMismatch
                    iMatchingCount -= iMismatch
                End If
            End If
        Next I

    End Sub

    ''' <summary>
    ''' Adds to the counts passed in without clearing them, so zeroed arrays and counts are
    ''' expected.
    ''' </summary>
    Public Sub MakeFrequencyTableBySubset(ByRef iInteger() As Int32, ByRef bInSubset() As Boolean, ByVal iLengthCount As Int32, ByRef bInLengthMatchingSubset() As Boolean, ByRef iSubsetFreq() As Int32, ByRef iMatchingSubsetFreq() As Int32, ByRef iSubsetCount As Int32, ByRef iMatchingSubsetCount As Int32)

        Dim I As Int32
        For I = 1 To iLengthCount
            If bInSubset(I) Then
                iSubsetFreq(iInteger(I)) += 1
                iSubsetCount += 1
            Else
                iMatchingSubsetFreq(iInteger(I)) += 1
                iMatchingSubsetCount += 1
            End If
        Next I

    End Sub

    ''' <summary>
    ''' Returns Int32.MinValue for an empty list.
    ''' </summary>
    Public Function i_MaxInteger(ByRef iInteger() As Int32, ByVal iIntegerCount As Int32) As Int32

        If iIntegerCount < 1 Then
            Return Int32.MinValue
        End If

        i_MaxInteger = iInteger(1)
        Dim I As Int32
        For I = 2 To iIntegerCount
            If iInteger(I) > i_MaxInteger Then i_MaxInteger = iInteger(I)
        Next I

    End Function

End Module
