''' <summary>
''' Matrix helpers for the GraphStructureAnalysisEnvironment, used by the Newman community split.
''' Arrays are 1-based like the rest of the environment: element 0 is never used.
''' </summary>
Module GSAE_Matrices

    ''' <summary>
    ''' Finds the eigenvector of the symmetric matrix fMatrix (1..iDim square) whose eigenvalue is
    ''' the most positive, by power iteration on the matrix shifted by a bound on its largest
    ''' eigenvalue size, so that every eigenvalue of the shifted matrix is non-negative. Stops when
    ''' no element of the unit vector changes by more than fTolerance, or after iMaxIterations
    ''' rounds. fEigenVector(1..iDim) returns the unit
    ''' vector and fEigenValue its eigenvalue.
    ''' </summary>
    Public Sub ExtractMostPositiveEigenvector(ByRef fMatrix(,) As Double, ByVal iDim As Integer, ByVal fTolerance As Double, ByRef iMaxIterations As Integer, ByRef fEigenVector() As Double, ByRef fEigenValue As Double)
        Dim fNext(iDim) As Double
        Dim fShift, fRowSum, fNorm, fChange As Double
        Dim iRow, iCol, iIteration As Integer

        ' The largest absolute row sum bounds the size of every eigenvalue
        For iRow = 1 To iDim
            fRowSum = 0
            For iCol = 1 To iDim
                fRowSum += Math.Abs(fMatrix(iRow, iCol))
            Next iCol
            If fRowSum > fShift Then fShift = fRowSum
        Next iRow

        ' An uneven start, so that it is not orthogonal to the vector sought
        fNorm = 0
        For iRow = 1 To iDim
            fEigenVector(iRow) = 1 + iRow / iDim
            fNorm += fEigenVector(iRow) ^ 2
        Next iRow
        For iRow = 1 To iDim
            fEigenVector(iRow) /= Math.Sqrt(fNorm)
        Next iRow

        For iIteration = 1 To iMaxIterations
            fNorm = 0
            For iRow = 1 To iDim
                fNext(iRow) = fShift * fEigenVector(iRow)
                For iCol = 1 To iDim
                    fNext(iRow) += fMatrix(iRow, iCol) * fEigenVector(iCol)
                Next iCol
                fNorm += fNext(iRow) ^ 2
            Next iRow
            fNorm = Math.Sqrt(fNorm)
            If fNorm = 0 Then Exit For
            fChange = 0
            For iRow = 1 To iDim
                fNext(iRow) /= fNorm
                If Math.Abs(fNext(iRow) - fEigenVector(iRow)) > fChange Then fChange = Math.Abs(fNext(iRow) - fEigenVector(iRow))
                fEigenVector(iRow) = fNext(iRow)
            Next iRow
            If fChange <= fTolerance Then Exit For
        Next iIteration

        ' The Rayleigh quotient of the unit vector gives its eigenvalue
        fEigenValue = 0
        For iRow = 1 To iDim
            For iCol = 1 To iDim
                fEigenValue += fEigenVector(iRow) * fMatrix(iRow, iCol) * fEigenVector(iCol)
            Next iCol
        Next iRow
    End Sub

    ''' <summary>
    ''' Copies into iSubmatrix the rows and columns of iMatrix (1..iDim square) for the nodes whose
    ''' iGroupID is iGroup, in node ID order, so that the k-th member is row and column k.
    ''' </summary>
    Public Sub MakeSubmatrix(ByRef iMatrix(,) As Integer, ByVal iDim As Integer, ByRef iGroupID() As Integer, ByVal iGroup As Integer, ByRef iSubmatrix(,) As Integer)
        Dim iMember(iDim) As Integer
        Dim iMembers, iNode, iRow, iCol As Integer

        For iNode = 1 To iDim
            If iGroupID(iNode) = iGroup Then
                iMembers += 1
                iMember(iMembers) = iNode
            End If
        Next iNode
        For iRow = 1 To iMembers
            For iCol = 1 To iMembers
                iSubmatrix(iRow, iCol) = iMatrix(iMember(iRow), iMember(iCol))
            Next iCol
        Next iRow
    End Sub

End Module
