''' <summary>
''' Provides dense linear algebra on Double arrays indexed from 1, where element 0 of each dimension
''' is left out of nearly every loop, together with ordinary and weighted least-squares solvers
''' built from those routines. Most routines write into an output array passed by reference, which
''' the caller must size beforehand. They report success as a Boolean, or as -999 for the routines
''' that return a Double, and the Try blocks turn exceptions into that failure value.
''' OverDetLeastSquare solves the normal equations through an upper triangular factor kept in the
''' shared field mm_S. OverDetLeastSquareWeighted repeatedly reweights rows with Biweight and calls
''' that solver, and the overloads that take m_TriangS copy mm_S out right after the solve. Several
''' overloads only check a flag and pass the call to the matching vector or matrix routine.
''' </summary>
Public Class clsMatrix
    ''' <summary>
    ''' Upper triangular factor S, with S^T S = A^T A, from the most recent OverDetLeastSquare call,
    ''' which ReDims it to (upCol, upCol), so row 0, column 0 and the lower triangle hold zeros. It
    ''' is Nothing until the first solve, and because it is Shared each later solve replaces it,
    ''' including every pass inside OverDetLeastSquareWeighted.
    ''' </summary>
    Public Shared mm_S(,) As Double
    'Matrix Computation methods
    'Addition of a matrix
    Public Shared Function AddMatrix(ByRef m_A(,) As Double, ByRef m_B(,) As Double, ByRef m_C(,) As Double) As Boolean
        ' Indexes are Short, so an upper bound above 32767 overflows on assignment, and the Try
        ' turns that into False; the same holds in the routines below.
        Dim nRowA As Short, nColA As Short, iRow As Short, iCol As Short
        Try
            nRowA = m_A.GetUpperBound(0)
            nColA = m_A.GetUpperBound(1)
            ' Only m_A and m_B are compared; m_C must be at least as large, or the out-of-range
            ' write is caught as False after earlier elements of m_C were already set.
            If nRowA = m_B.GetUpperBound(0) And nColA = m_B.GetUpperBound(1) Then
                ' Starting at 1 leaves row 0 and column 0 of m_C as they were.
                For iRow = 1 To nRowA
                    For iCol = 1 To nColA
                        m_C(iRow, iCol) = m_A(iRow, iCol) + m_B(iRow, iCol)
                    Next iCol
                Next iRow
                AddMatrix = True
            Else
                AddMatrix = False
            End If
        Catch ex As Exception
            AddMatrix = False
        End Try
    End Function
    'Addition of a vector
    Public Shared Function AddVector(ByRef v_A() As Double, ByRef v_B() As Double, ByRef v_C() As Double) As Boolean
        Dim nRowA As Short, iRow As Short
        Try
            nRowA = v_A.GetUpperBound(0)
            ' As in AddMatrix, v_C is not compared and must have at least v_A's upper bound.
            If nRowA = v_B.GetUpperBound(0) Then
                For iRow = 1 To nRowA
                    v_C(iRow) = v_A(iRow) + v_B(iRow)
                Next iRow
                AddVector = True
            Else
                AddVector = False
            End If
        Catch ex As Exception
            AddVector = False
        End Try
    End Function
    'Copy a matrix
    Public Shared Function CopyMatrix(ByRef m_A(,) As Double, ByRef m_B(,) As Double) As Boolean
        ' There is no Try here, so a Nothing argument throws to the caller instead of producing
        ' False.
        If m_A.GetUpperBound(0) = m_B.GetUpperBound(0) And m_A.GetUpperBound(1) = m_B.GetUpperBound(1) Then
            ' Array.Copy walks both rectangular arrays in storage order, so with equal bounds it
            ' copies every element, row 0 and column 0 included.
            Array.Copy(m_A, m_B, m_A.Length)
            CopyMatrix = True
        Else
            CopyMatrix = False
        End If
    End Function
    'Copy a vector
    Public Shared Function CopyVector(ByRef v_A() As Double, ByRef v_B() As Double) As Boolean
        ' CopyTo starts at index 0, so element 0 is copied too; without a Try, a Nothing argument
        ' throws to the caller.
        If v_A.GetUpperBound(0) = v_B.GetUpperBound(0) Then
            v_A.CopyTo(v_B, 0)
            CopyVector = True
        Else
            CopyVector = False
        End If
    End Function
    'Invert a matrix
    Public Overloads Shared Function InvertMatrix(ByRef m_A(,) As Double, ByRef m_B(,) As Double) As Boolean
        ' The determinant computed by the other overload is discarded here.
        Dim Det As Double = 0
        InvertMatrix = InvertMatrix(m_A, m_B, Det)
    End Function
    ''' <summary>
    ''' Gauss-Jordan inversion with partial pivoting: each row operation on m_A is applied to m_B as
    ''' well, so m_A is consumed and ends as the identity while m_B ends as the inverse, and Det as
    ''' the determinant. For [[1,2],[3,4]] the rows swap (Det -1), the pivots are 3 and 2/3 (Det
    ''' -1*3*(2/3) = -2), and m_B ends as [[-2,1],[1.5,-0.5]].
    ''' </summary>
    Public Overloads Shared Function InvertMatrix(ByRef m_A(,) As Double, ByRef m_B(,) As Double, ByRef Det As Double) As Boolean
        Dim NbRowCol As Short, nCol As Short, Factor As Double
        Dim iRow As Short, unCol As Short, iPivot As Short, Dl As Double
        Dim ACont As Double
        Try
            NbRowCol = m_A.GetUpperBound(0)
            ' m_A must be square and m_B must have the same bounds.
            If NbRowCol = m_A.GetUpperBound(1) And NbRowCol = m_B.GetUpperBound(0) And NbRowCol = m_B.GetUpperBound(1) Then
                ' Only the diagonal of m_B is set, so m_B must arrive with zero off-diagonal
                ' entries, for example freshly dimensioned, to start as the identity.
                For iRow = 1 To NbRowCol
                    m_B(iRow, iRow) = 1
                Next iRow
                'Triangulation of Matrix
                Det = 1
                For unCol = 1 To NbRowCol
                    ' The last column has no rows below the diagonal, so no pivot search is
                    ' needed.
                    If unCol <> NbRowCol Then
                        iPivot = unCol
                        ACont = Math.Abs(m_A(unCol, unCol))
                        ' The comparison is strict, so on equal magnitudes the higher row is kept
                        ' as pivot.
                        For iRow = unCol + 1 To NbRowCol
                            If ACont < Math.Abs(m_A(iRow, unCol)) Then
                                iPivot = iRow
                                ACont = Math.Abs(m_A(iRow, unCol))
                            End If
                        Next iRow
                        ' Whole rows of both matrices swap together so m_B keeps matching the
                        ' operations applied to m_A; each swap negates the determinant.
                        If iPivot <> unCol Then
                            For nCol = 1 To NbRowCol
                                Dl = m_A(iPivot, nCol)
                                m_A(iPivot, nCol) = m_A(unCol, nCol)
                                m_A(unCol, nCol) = Dl
                                Dl = m_B(iPivot, nCol)
                                m_B(iPivot, nCol) = m_B(unCol, nCol)
                                m_B(unCol, nCol) = Dl
                            Next nCol
                            Det = -Det
                        End If
                    End If
                    ' A pivot below 1e-8 in magnitude returns False at once, leaving m_A, m_B and
                    ' Det partly transformed.
                    If Math.Abs(m_A(unCol, unCol)) < 1.0E-08 Then
                        InvertMatrix = False
                        Exit Function
                    Else
                        ' The pivot is multiplied into Det before its row is scaled to 1, so after
                        ' the last column Det equals the determinant of the original m_A.
                        ACont = m_A(unCol, unCol)
                        Det = ACont * Det
                        For nCol = 1 To NbRowCol
                            m_A(unCol, nCol) = m_A(unCol, nCol) / ACont
                            m_B(unCol, nCol) = m_B(unCol, nCol) / ACont
                        Next nCol
                        ' Every other row, above and below, is cleared in this column, so no back
                        ' substitution follows. Factor is read first because the update overwrites
                        ' m_A(iRow, unCol).
                        For iRow = 1 To NbRowCol
                            Factor = m_A(iRow, unCol)
                            If iRow <> unCol Then
                                For nCol = 1 To NbRowCol
                                    m_A(iRow, nCol) = m_A(iRow, nCol) - Factor * m_A(unCol, nCol)
                                    m_B(iRow, nCol) = m_B(iRow, nCol) - Factor * m_B(unCol, nCol)
                                Next nCol
                            End If
                        Next iRow
                    End If
                Next unCol
                InvertMatrix = True
            Else
                InvertMatrix = False
            End If
        Catch ex As Exception
            InvertMatrix = False
        End Try
    End Function
    ''' <summary>
    ''' Inverts an upper triangular matrix in place, row by row from the top, using X(i,j) = -sum
    ''' over k from i to j-1 of X(i,k)*U(k,j), divided by U(j,j). Row iRow is finished before lower
    ''' rows change, so X factors come from this row and U factors from lower rows still holding
    ''' original values. Example: [[2,4],[0,5]] becomes [[0.5,-0.4],[0,0.2]], with -0.4 =
    ''' -(0.5*4)/5.
    ''' </summary>
    Public Shared Function InvertMatrixTS(ByRef m_A(,) As Double) As Boolean
        'Triangular matrix inversion (Superior matrix)
        'The input matrix contains the results of the triangular matrix decomposition
        Dim NbRowCol As Short, iRow As Short, nCol As Short, Sum As Double
        Dim k As Short
        Try
            NbRowCol = m_A.GetUpperBound(0)
            If NbRowCol = m_A.GetUpperBound(1) Then
                For iRow = 1 To NbRowCol
                    For nCol = 1 To NbRowCol
                        If nCol = iRow Then
                            ' The diagonal is replaced first because the entries to its right use
                            ' it as X(iRow, iRow); Double division by zero does not throw and
                            ' would give infinity here.
                            m_A(iRow, iRow) = 1 / m_A(iRow, iRow)
                        Else
                            Sum = 0
                            'Note: when iRow>nCol , the result is m_A(iRow,iRow)=0
                            For k = iRow To nCol - 1
                                Sum = Sum + m_A(iRow, k) * m_A(k, nCol)
                            Next k
                            If Math.Abs(m_A(nCol, nCol)) < 1.0E-08 Then
                                InvertMatrixTS = False
                                Exit Function
                            Else
                                m_A(iRow, nCol) = -Sum / m_A(nCol, nCol)
                            End If
                        End If
                    Next nCol
                Next iRow
                InvertMatrixTS = True
            Else
                InvertMatrixTS = False
            End If
        Catch ex As Exception
            InvertMatrixTS = False
        End Try
    End Function
    'for  Multiplication by Vectors
    Public Overloads Shared Function MultiplyMatrix(ByRef m_A() As Double, ByRef m_B(,) As Double, ByRef m_C() As Double, ByVal byOptionVector As Byte)
        ' Declared without As, so it returns an Object holding the Boolean; only 1 selects row
        ' vector times matrix, and any other value returns False without computing.
        If byOptionVector = 1 Then
            MultiplyMatrix = MultiplyVectorMatrix(m_A, m_B, m_C)
        Else
            MultiplyMatrix = False
        End If
    End Function
    Public Overloads Shared Function MultiplyMatrix(ByRef m_A(,) As Double, ByRef m_B() As Double, ByRef m_C() As Double, ByVal byOptionVector As Byte)
        ' Only 2 selects matrix times column vector.
        If byOptionVector = 2 Then
            MultiplyMatrix = MultiplyMatrixVector(m_A, m_B, m_C)
        Else
            MultiplyMatrix = False
        End If
    End Function
    Public Overloads Shared Function MultiplyMatrix(ByRef m_A() As Double, ByRef m_B() As Double, ByRef m_C(,) As Double, ByVal byOptionVector As Byte)
        ' Only 3 selects the outer product of two vectors.
        If byOptionVector = 3 Then
            MultiplyMatrix = MultiplyVectorVector(m_A, m_B, m_C)
        Else
            MultiplyMatrix = False
        End If
    End Function
    'Matrix multiplication
    Public Overloads Shared Function MultiplyMatrix(ByRef m_A(,) As Double, ByRef m_B(,) As Double, ByRef m_C(,) As Double)
        Dim MRigLG As Short, MRigCG As Short, MColCD As Short, IRMCG As Short, ICMCD As Short, ICMLG As Short
        Try
            MRigLG = m_A.GetUpperBound(0)
            MRigCG = m_A.GetUpperBound(1)
            MColCD = m_B.GetUpperBound(1)
            ' Unlike AddMatrix, m_C is checked too, so a wrong target gives False before any
            ' write. Example: A with bounds (2,3) and B with bounds (3,4) need C with bounds
            ' (2,4).
            If MRigCG = m_B.GetUpperBound(0) And MRigLG = m_C.GetUpperBound(0) And MColCD = m_C.GetUpperBound(1) Then
                For ICMLG = 1 To MRigLG
                    For ICMCD = 1 To MColCD
                        ' Each entry is reset and then accumulated while m_A and m_B are still
                        ' read, so m_C must be a different array from both inputs.
                        m_C(ICMLG, ICMCD) = 0
                        For IRMCG = 1 To MRigCG
                            m_C(ICMLG, ICMCD) = m_C(ICMLG, ICMCD) + m_A(ICMLG, IRMCG) * m_B(IRMCG, ICMCD)
                        Next IRMCG
                    Next ICMCD
                Next ICMLG
                MultiplyMatrix = True
            Else
                MultiplyMatrix = False
            End If
        Catch ex As Exception
            MultiplyMatrix = False
        End Try
    End Function
    'Multiplication of vector times matrix
    Public Shared Function MultiplyVectorMatrix(ByRef v_A() As Double, ByRef m_B(,) As Double, ByRef v_C() As Double) As Boolean
        Dim VRigLG As Short, VColCD As Short, IRVLG As Short, ICVCD As Short
        Try
            VRigLG = v_A.GetUpperBound(0)
            VColCD = m_B.GetUpperBound(1)
            ' v_A acts as a row vector: v_C(j) = sum over i of v_A(i)*m_B(i,j); v_A's length must
            ' match m_B's rows and v_C's length its columns.
            If VRigLG = m_B.GetUpperBound(0) And VColCD = v_C.GetUpperBound(0) Then
                For ICVCD = 1 To VColCD
                    v_C(ICVCD) = 0
                    For IRVLG = 1 To VRigLG
                        v_C(ICVCD) = v_C(ICVCD) + v_A(IRVLG) * m_B(IRVLG, ICVCD)
                    Next IRVLG
                Next ICVCD
                MultiplyVectorMatrix = True
            Else
                MultiplyVectorMatrix = False
            End If
        Catch ex As Exception
            MultiplyVectorMatrix = False
        End Try
    End Function
    'Multiplication of matrix times Vector
    Public Shared Function MultiplyMatrixVector(ByRef m_A(,) As Double, ByRef v_B() As Double, ByRef v_C() As Double) As Boolean
        Dim VRigLG As Short, MColCD As Short, IRMLG As Short, ICMCD As Short
        Try
            VRigLG = m_A.GetUpperBound(0)
            MColCD = v_B.GetUpperBound(0)
            ' v_B acts as a column vector: v_C(i) = sum over j of m_A(i,j)*v_B(j).
            If VRigLG = v_C.GetUpperBound(0) And MColCD = m_A.GetUpperBound(1) Then
                For IRMLG = 1 To VRigLG
                    v_C(IRMLG) = 0
                    For ICMCD = 1 To MColCD
                        v_C(IRMLG) = v_C(IRMLG) + m_A(IRMLG, ICMCD) * v_B(ICMCD)
                    Next ICMCD
                Next IRMLG
                MultiplyMatrixVector = True
            Else
                MultiplyMatrixVector = False
            End If
        Catch ex As Exception
            MultiplyMatrixVector = False
        End Try
    End Function
    'Multiplication of Vector times Vector
    Public Shared Function MultiplyVectorVector(ByRef v_A() As Double, ByRef v_B() As Double, ByRef m_C(,) As Double) As Boolean
        Dim VecRigLG As Short, VecColCD As Short, iRow As Short, iCo As Short
        Try
            VecRigLG = v_A.GetUpperBound(0)
            VecColCD = v_B.GetUpperBound(0)
            ' m_C(i,j) = v_A(i)*v_B(j); for v_A = (1,2) and v_B = (3,4,5), m_C needs bounds (2,3)
            ' and row 2 is (6,8,10).
            If VecRigLG = m_C.GetUpperBound(0) And VecColCD = m_C.GetUpperBound(1) Then
                For iRow = 1 To VecRigLG
                    For iCo = 1 To VecColCD
                        m_C(iRow, iCo) = v_A(iRow) * v_B(iCo)
                    Next iCo
                Next iRow
                MultiplyVectorVector = True
            Else
                MultiplyVectorVector = False
            End If
        Catch ex As Exception
            MultiplyVectorVector = False
        End Try
    End Function
    'Multiply matrix or vector by a real number
    Public Overloads Shared Function MultiplyNumMatrix(ByVal Num As Double, ByRef m_A() As Double, ByRef m_B() As Double, ByVal byOptionVector As Boolean)
        ' True passes the call to MultiplyNumVector; False returns False without computing.
        If byOptionVector = True Then
            MultiplyNumMatrix = MultiplyNumVector(Num, m_A, m_B)
        Else
            MultiplyNumMatrix = False
        End If
    End Function
    Public Overloads Shared Function MultiplyNumMatrix(ByRef Num As Double, ByRef m_A(,) As Double, ByRef m_B(,) As Double, Optional ByRef Vector As Boolean = False)
        Dim iRow As Short, nCol As Short, nColA As Short, nRowA As Short
        Try
            nRowA = m_A.GetUpperBound(0)
            nColA = m_A.GetUpperBound(1)
            ' No bounds are compared: m_B must be at least as large as m_A, or the write past its
            ' end is caught as False after earlier elements were set.
            For iRow = 1 To nRowA
                For nCol = 1 To nColA
                    m_B(iRow, nCol) = Num * m_A(iRow, nCol)
                Next nCol
            Next iRow
            MultiplyNumMatrix = True
        Catch ex As Exception
            MultiplyNumMatrix = False
        End Try
    End Function
    'to multiply a Vector by a real number
    Public Shared Function MultiplyNumVector(ByVal Num As Double, ByRef v_A() As Double, ByRef v_B() As Double)
        Dim iCo As Short, VectColCD As Short
        Try
            VectColCD = v_A.GetUpperBound(0)
            ' As with the matrix form, v_B must be at least as long as v_A.
            For iCo = 1 To VectColCD
                v_B(iCo) = Num * v_A(iCo)
            Next iCo
            MultiplyNumVector = True
        Catch ex As Exception
            MultiplyNumVector = False
        End Try
    End Function
    'Norm of a vector
    Public Shared Function NormVector(ByRef v_A() As Double) As Double
        Dim Norm As Double, nCol As Short
        Try
            Norm = 0.0#
            ' The loop starts at 0, so element 0 counts, unlike NormVectorIgnore0Element; an empty
            ' array gives 0, and -999 on exception cannot be mistaken for a norm.
            For nCol = 0 To v_A.GetUpperBound(0)
                Norm = Norm + v_A(nCol) * v_A(nCol)
            Next nCol
            NormVector = System.Math.Sqrt(Norm)
        Catch ex As Exception
            NormVector = -999
        End Try
    End Function
    'Norm2 of a vector neglecting v_A(0)
    Public Shared Function NormVectorIgnore0Element(ByRef v_A() As Double) As Double
        Dim norm As Double, nCol As Short
        Try
            norm = 0.0#
            ' Element 0 is skipped: (9,3,4) gives 5.
            For nCol = 1 To v_A.GetUpperBound(0)
                norm = norm + v_A(nCol) * v_A(nCol)
            Next nCol
            NormVectorIgnore0Element = Math.Sqrt(norm)
        Catch ex As Exception
            NormVectorIgnore0Element = -999
        End Try
    End Function
    'Dot  product
    Public Shared Function ScalarProduct(ByRef v_A() As Double, ByRef v_B() As Double) As Double
        Dim iCo As Short, PV As Double, VectColCD As Short
        Try
            VectColCD = v_A.GetUpperBound(0)
            ' Different upper bounds give -999; element 0 takes no part in the product.
            If VectColCD = v_B.GetUpperBound(0) Then
                PV = 0.0#
                For iCo = 1 To VectColCD
                    PV = PV + v_A(iCo) * v_B(iCo)
                Next iCo
                ScalarProduct = PV
            Else
                ScalarProduct = -999
            End If
        Catch ex As Exception
            ScalarProduct = -999
        End Try
    End Function
    'Square root of a matrix
    Public Overloads Shared Function SqrMatrixD(ByRef m_A() As Double, ByVal Vector As Boolean) As Boolean
        ' With the flag False the function value is never assigned, and VB returns that as False.
        If Vector = True Then
            SqrMatrixD = SqrVector(m_A)
        End If
    End Function
    Public Overloads Shared Function SqrMatrixD(ByRef m_A(,) As Double, ByVal Vector As Boolean) As Boolean
        ' With the flag True the function value is never assigned and comes back False.
        If Vector = False Then
            SqrMatrixD = SqrMatrixD(m_A)
        End If
    End Function
    ''' <summary>
    ''' Takes the square root of each element's absolute value, not a matrix square root. On the
    ''' diagonal weight matrix of OverDetLeastSquareWeighted, zeros stay zero and each weight w
    ''' becomes sqrt(w).
    ''' </summary>
    Public Overloads Shared Function SqrMatrixD(ByRef m_A(,) As Double) As Boolean
        Dim iRow As Short, nCol As Short, NbRowCol As Short
        Try
            NbRowCol = m_A.GetUpperBound(0)
            If NbRowCol = m_A.GetUpperBound(1) Then
                For iRow = 1 To NbRowCol
                    For nCol = 1 To NbRowCol
                        m_A(iRow, nCol) = System.Math.Sqrt(Math.Abs(m_A(iRow, nCol)))
                    Next nCol
                Next iRow
                SqrMatrixD = True
            Else
                SqrMatrixD = False
            End If
        Catch ex As Exception
            SqrMatrixD = False
        End Try
    End Function
    'square root of a vector
    Public Shared Function SqrVector(ByRef v_A() As Double) As Boolean
        Dim iCo As Short, VectColCD As Short
        Try
            VectColCD = v_A.GetUpperBound(0)
            For iCo = 1 To VectColCD
                ' Elements are replaced in place; -4 becomes 2.
                v_A(iCo) = System.Math.Sqrt(Math.Abs(v_A(iCo)))
            Next iCo
            SqrVector = True
        Catch ex As Exception
            SqrVector = False
        End Try
    End Function
    'substraction of 2 matrices or 2 vectors
    Public Overloads Shared Function SubstractMatrix(ByRef m_A() As Double, ByRef m_B() As Double, ByRef m_C() As Double, ByVal Vector As Boolean) As Boolean
        If Vector = True Then
            SubstractMatrix = SubstractVector(m_A, m_B, m_C)
        End If
    End Function
    Public Overloads Shared Function SubstractMatrix(ByRef m_A(,) As Double, ByRef m_B(,) As Double, ByRef m_C(,) As Double, ByVal Vector As Boolean) As Boolean
        ' With the flag True the function value is never assigned and comes back False.
        If Vector = False Then
            SubstractMatrix = SubstractMatrix(m_A, m_B, m_C)
        End If
    End Function
    'substraction of 2 matrices
    Public Overloads Shared Function SubstractMatrix(ByRef m_A(,) As Double, ByRef m_B(,) As Double, ByRef m_C(,) As Double) As Boolean
        Dim iRow As Short, nCol As Short, nRowA As Short, nColA As Short
        Try
            nRowA = m_A.GetUpperBound(0)
            nColA = m_A.GetUpperBound(1)
            ' As in AddMatrix, m_C is not compared and must be at least as large as m_A.
            If nRowA = m_B.GetUpperBound(0) And nColA = m_B.GetUpperBound(1) Then
                For iRow = 1 To nRowA
                    For nCol = 1 To nColA
                        m_C(iRow, nCol) = m_A(iRow, nCol) - m_B(iRow, nCol)
                    Next nCol
                Next iRow
                SubstractMatrix = True
            Else
                SubstractMatrix = False
            End If
        Catch ex As Exception
            SubstractMatrix = False
        End Try
    End Function
    'substraction of 2 vectors
    Public Shared Function SubstractVector(ByRef v_A() As Double, ByRef v_B() As Double, ByRef v_C() As Double) As Boolean
        Dim iCo As Short, VectColCD As Short
        Try
            VectColCD = v_A.GetUpperBound(0)
            ' v_C is not compared and must be at least as long as v_A.
            If VectColCD = v_B.GetUpperBound(0) Then
                For iCo = 1 To VectColCD
                    v_C(iCo) = v_A(iCo) - v_B(iCo)
                Next iCo
                SubstractVector = True
            Else
                SubstractVector = False
            End If
        Catch ex As Exception
            SubstractVector = False
        End Try
    End Function
    'Transpose of a Matrix
    Public Shared Function TransposeMatrix(ByRef m_A(,) As Double, ByRef m_B(,) As Double) As Boolean
        Dim nRowA As Short, iRow As Short, nCol As Short, nColA As Short
        Try
            nRowA = m_A.GetUpperBound(0)
            nColA = m_A.GetUpperBound(1)
            ' m_B must have swapped bounds: m_A with bounds (3,2) needs m_B with bounds (2,3).
            If nRowA = m_B.GetUpperBound(1) And nColA = m_B.GetUpperBound(0) Then
                For iRow = 1 To nRowA
                    For nCol = 1 To nColA
                        m_B(nCol, iRow) = m_A(iRow, nCol)
                    Next nCol
                Next iRow
                TransposeMatrix = True
            Else
                TransposeMatrix = False
            End If
        Catch ex As Exception
            TransposeMatrix = False
        End Try
    End Function
    'general case of the least square method without weights (LSM)
    Public Overloads Shared Function OverDetLeastSquare(ByRef m_A(,) As Double, ByRef v_d() As Double, ByRef v_X() As Double, ByVal RecupMatrixS As Boolean, ByRef m_TriangS(,) As Double) As Boolean
        'CALL: OverDetLeastSquare (A, b, x, CUVrai, S)
        If RecupMatrixS Then
            ' RecupMatrixS only chooses whether the factor in mm_S is copied into m_TriangS
            ' afterwards.
            OverDetLeastSquare = OverDetLeastSquare(m_A, v_d, v_X, m_TriangS)
        Else
            OverDetLeastSquare = OverDetLeastSquare(m_A, v_d, v_X)
        End If
    End Function
    ''' <summary>
    ''' Solves the normal equations A^T A x = A^T d: builds G = A^T A, factors it as S^T S with S
    ''' upper triangular (a Cholesky factor, kept in mm_S), then solves S^T t = A^T d forward and S
    ''' x = t backward. v_X is not resized and must have at least upCol as upper bound.
    ''' </summary>
    Public Overloads Shared Function OverDetLeastSquare(ByRef m_A(,) As Double, ByRef v_d() As Double, ByRef v_X() As Double) As Boolean
        Dim Mcol As Double, nRow As Short, nCol As Short, lRow As Short, lCol As Short, upRow As Short, upCol As Short
        Dim MHCD(,) As Double, MHLG(,) As Double, MDHG() As Double, MtBG() As Double
        Try
            upRow = m_A.GetUpperBound(0)
            upCol = m_A.GetUpperBound(1)
            ' All work arrays and mm_S are ReDimmed on each call, so the sizes of MHCD and MHLG
            ' match TransposeMatrix and MultiplyMatrix by construction, and their ignored results
            ' cannot be shape failures.
            ReDim MHCD(upCol, upRow), MHLG(upCol, upCol), mm_S(upCol, upCol), MDHG(upCol), MtBG(upCol)
            TransposeMatrix(m_A, MHCD)
            MultiplyMatrix(MHCD, m_A, MHLG)
            nRow = 1
            ' First row of S: S(1,1) = sqrt(G(1,1)) and S(1,j) = G(1,j)/S(1,1). For G =
            ' [[4,2],[2,5]] this gives S(1,1) = 2 and S(1,2) = 1.
            mm_S(1, 1) = System.Math.Sqrt(MHLG(1, 1))
            For nCol = 2 To upCol
                mm_S(1, nCol) = MHLG(1, nCol) / mm_S(1, 1)
            Next nCol
            ' Row n of S: the diagonal is sqrt(G(n,n) - sum of S(l,n)^2 over l < n), the entries
            ' to its right are (G(n,c) - sum of S(l,n)*S(l,c)) / S(n,n), and the left part is
            ' zero. Continuing the example, S(2,2) = sqrt(5 - 1) = 2.
            For nRow = 2 To upCol
                For nCol = 1 To upCol
                    If nCol < nRow Then
                        mm_S(nRow, nCol) = 0.0#
                    ElseIf nCol = nRow Then
                        Mcol = 0.0#
                        For lCol = 1 To nRow - 1
                            Mcol = Mcol + mm_S(lCol, nRow) * mm_S(lCol, nRow)
                        Next lCol
                        ' Math.Sqrt of a negative value yields NaN and dividing by a zero diagonal
                        ' does not throw, so a rank-deficient m_A still returns True, with
                        ' non-finite values in v_X.
                        mm_S(nRow, nRow) = System.Math.Sqrt(MHLG(nRow, nRow) - Mcol)
                    Else
                        Mcol = 0.0#
                        For lCol = 1 To nRow - 1
                            Mcol = Mcol + mm_S(lCol, nRow) * mm_S(lCol, nCol)
                        Next lCol
                        mm_S(nRow, nCol) = (MHLG(nRow, nCol) - Mcol) / mm_S(nRow, nRow)
                    End If
                Next nCol
            Next nRow
            ' MDHG = A^T d, built straight from the columns of m_A rather than from MHCD.
            For nCol = 1 To upCol
                Mcol = 0
                For nRow = 1 To upRow
                    Mcol = Mcol + m_A(nRow, nCol) * v_d(nRow)
                Next nRow
                MDHG(nCol) = Mcol
            Next
            ' Forward substitution S^T t = A^T d. With A^T d = (6,12) in the example, t(1) = 3 and
            ' t(2) = (12 - 1*3)/2 = 4.5.
            MtBG(1) = MDHG(1) / mm_S(1, 1)
            For nCol = 2 To upCol
                Mcol = 0.0#
                For lRow = 1 To nCol - 1
                    Mcol = Mcol + mm_S(lRow, nCol) * MtBG(lRow)
                Next lRow
                MtBG(nCol) = (MDHG(nCol) - Mcol) / mm_S(nCol, nCol)
            Next nCol
            ' Back substitution S x = t: x(2) = 4.5/2 = 2.25 and x(1) = (3 - 1*2.25)/2 = 0.375,
            ' which satisfies G x = (6,12).
            v_X(upCol) = MtBG(upCol) / mm_S(upCol, upCol)
            For nRow = upCol - 1 To 1 Step -1
                Mcol = 0.0#
                For nCol = nRow + 1 To upCol
                    Mcol = Mcol + mm_S(nRow, nCol) * v_X(nCol)
                Next nCol
                v_X(nRow) = (MtBG(nRow) - Mcol) / mm_S(nRow, nRow)
            Next nRow
            OverDetLeastSquare = True
        Catch ex As Exception
            OverDetLeastSquare = False
        End Try
    End Function
    'Other form of the ordinary least square method
    'CALL: OverDetLeastSquare(A, b, x, m_TriangS)
    Public Overloads Shared Function OverDetLeastSquare(ByRef m_A(,) As Double, ByRef v_d() As Double, ByRef v_X() As Double, ByRef m_TriangS(,) As Double) As Boolean
        ' mm_S has just been rebuilt, so m_TriangS must already have bounds (upCol, upCol);
        ' CopyMatrix has no Try, so a Nothing m_TriangS throws out of this overload.
        If OverDetLeastSquare(m_A, v_d, v_X) Then
            If CopyMatrix(mm_S, m_TriangS) Then
                OverDetLeastSquare = True
            Else
                OverDetLeastSquare = False
            End If
        Else
            OverDetLeastSquare = False
        End If
    End Function
    'MS each element of m_TriangS is of type Double and it is Friend like the corresponding Sub
    'and is directly accessible from UTM, LLH and GridConvergence classes
    'MS is of square m_A dimension
    'IMPLEMENTATION OF LSM WITH WEIGHTS. (WLS method)
    'CALL: OverDetLeastSquareWeighted(A, b, r, X, CUVrai, Wout, S)
    Public Overloads Shared Function OverDetLeastSquareWeighted(ByRef m_A(,) As Double, ByRef v_d() As Double, ByRef v_r() As Double, ByRef v_X() As Double, ByRef v_W() As Double, ByVal RecupMatrixS As Boolean, ByRef m_TriangS(,) As Double) As Boolean
        If RecupMatrixS Then
            ' RecupMatrixS only chooses whether mm_S from the last weighted pass is copied into
            ' m_TriangS.
            OverDetLeastSquareWeighted = OverDetLeastSquareWeighted(m_A, v_d, v_r, v_X, v_W, m_TriangS)
        Else
            OverDetLeastSquareWeighted = OverDetLeastSquareWeighted(m_A, v_d, v_r, v_X, v_W)
        End If
    End Function
    ''' <summary>
    ''' Iteratively reweighted least squares. On entry v_r must hold the residuals of a starting
    ''' solution, for example from ComputeErrVect, because the first weights come from them. Each
    ''' pass weights rows by Biweight of the scaled residuals, solves the scaled problem and
    ''' recomputes v_r. On success v_X holds the last solution and v_W the square roots of the last
    ''' weights.
    ''' </summary>
    Public Overloads Shared Function OverDetLeastSquareWeighted(ByRef m_A(,) As Double, ByRef v_d() As Double, ByRef v_r() As Double, ByRef v_X() As Double, ByRef v_W() As Double) As Boolean
        Dim MD As Double, MRdMD As Double
        Dim iRow As Short, upRow As Short, iCol As Short, upCol As Short, iIter As Short
        Dim MWHILG(,) As Double, mm_T(,) As Double, MtHCD(,) As Double, MDHG() As Double, MRLG() As Double, MtDMUN() As Double
        Try
            upRow = m_A.GetUpperBound(0)
            upCol = m_A.GetUpperBound(1)
            ReDim MWHILG(upRow, upRow), mm_T(upRow, upCol), MtHCD(upCol, upRow)
            ' ReDim gives v_W a new array of bound upRow, replacing the caller's.
            ReDim MDHG(upRow), MRLG(upRow), MtDMUN(upCol), v_W(upRow)
            iIter = 0
            Do
                ' v_r is divided in place by what clsMath.MAD returns for it, so Biweight sees
                ' residuals relative to that value; on later passes v_r holds A x - d from the end
                ' of the previous pass.
                MD = clsMath.MAD(v_r)
                For iRow = 1 To upRow
                    v_r(iRow) = v_r(iRow) / MD
                Next iRow
                'Put the biweight function into a diagonal matrix of weights
                For iRow = 1 To upRow
                    For iCol = 1 To upRow
                        If iRow = iCol Then
                            ' Only the diagonal carries weight; a scaled residual of 0 gives 1,
                            ' one of 2.3425 gives 0.5625, and one beyond 4.685 gives 0, which
                            ' removes that row from this pass's solve.
                            MWHILG(iRow, iCol) = Biweight(v_r(iRow))
                        Else
                            MWHILG(iRow, iCol) = 0
                        End If
                    Next iCol
                Next iRow
                ' After this the diagonal holds sqrt(w), so mm_T = W^(1/2) A and MDHG = W^(1/2) d,
                ' and the unweighted solve on them minimizes the weighted sum of squared
                ' residuals.
                SqrMatrixD(MWHILG) 'Matrix of Weights
                'Transformation of the matrix A with weights
                MultiplyMatrix(MWHILG, m_A, mm_T)
                MultiplyMatrix(MWHILG, v_d, MDHG, 2)
                'Solution of the least square  problem with a matrix of weights
                OverDetLeastSquare(mm_T, MDHG, v_X)
                TransposeMatrix(mm_T, MtHCD)
                ' v_r still holds the residuals scaled in this pass, not yet recomputed.
                MultiplyMatrix(MWHILG, v_r, MRLG, 2)
                MultiplyMatrix(MtHCD, MRLG, MtDMUN, 2)
                ' MtDMUN = T^T W^(1/2) r = A^T W r, the gradient of the weighted sum of squares at
                ' the residuals the weights came from, taken before they are reevaluated: at the new
                ' solution it would be zero by construction. It vanishes once the solution stops
                ' moving. Its element 0 is never written after the ReDim, so it stays zero and does
                ' not affect the norm.
                MRdMD = NormVector(MtDMUN)
                'Reevaluation of the residuals
                ComputeErrVect(m_A, v_d, v_X, v_r)
                ' A NaN norm never compares below 1e-3, so a pass producing NaN keeps the loop
                ' running until the count passes 1000.
                iIter = iIter + 1
            Loop Until MRdMD < 1.0E-03 Or iIter > 1000
            ' iIter grows after each pass, so at most 1001 passes run. Exceeding that returns
            ' False, with v_X and v_r from the last pass.
            If iIter > 1000 Then
                OverDetLeastSquareWeighted = False
            Else
                For iRow = 1 To upRow
                    ' The diagonal of MWHILG holds square-rooted weights, so a Biweight value of
                    ' 0.5625 is reported as 0.75.
                    v_W(iRow) = MWHILG(iRow, iRow)
                Next iRow
                OverDetLeastSquareWeighted = True
            End If
        Catch ex As Exception
            OverDetLeastSquareWeighted = False
        End Try
    End Function
    ''' <summary>
    ''' When the weighted solve fails, the function value is never assigned and comes back False; on
    ''' success the copied factor belongs to W^(1/2) A from the final pass.
    ''' </summary>
    Public Overloads Shared Function OverDetLeastSquareWeighted(ByRef m_A(,) As Double, ByRef v_d() As Double, ByRef v_r() As Double, ByRef v_X() As Double, ByRef v_W() As Double, ByRef m_TriangS(,) As Double) As Boolean
        'Copy of matrix S in m_TriangS. The matrix S is a triangular and superior matrix
        If OverDetLeastSquareWeighted(m_A, v_d, v_r, v_X, v_W) Then
            If CopyMatrix(mm_S, m_TriangS) Then
                OverDetLeastSquareWeighted = True
            Else
                OverDetLeastSquareWeighted = False
            End If
        End If
    End Function
    'CALL: ComputeErrVect(A, b, x, r)
    Public Shared Function ComputeErrVect(ByRef m_A(,) As Double, ByRef v_d() As Double, ByRef v_X() As Double, ByRef v_r() As Double) As Boolean
        'Equation: v_r = A.v_X -v_d
        Dim nRow As Short, nCol As Short, upRow As Short, upCol As Short, Mem As Double
        Try
            upRow = m_A.GetUpperBound(0)
            upCol = m_A.GetUpperBound(1)
            ' All three vectors must match m_A's shape; the sign makes v_r(i) positive when the
            ' model value exceeds v_d(i).
            If v_X.GetUpperBound(0) = upCol And v_d.GetUpperBound(0) = upRow And v_r.GetUpperBound(0) = upRow Then
                For nRow = 1 To upRow
                    Mem = 0.0#
                    For nCol = 1 To upCol
                        Mem = Mem + m_A(nRow, nCol) * v_X(nCol)
                    Next nCol
                    v_r(nRow) = Mem - v_d(nRow)
                Next nRow
                ComputeErrVect = True
            Else
                ComputeErrVect = False
            End If
        Catch ex As Exception
            ComputeErrVect = False
        End Try
    End Function
    ''' <summary>
    ''' The weight (1 - (x/4.685)^2)^2 falls from 1 at x = 0 to 0 at |x| = 4.685 and stays 0 beyond;
    ''' its sign does not matter, since x is squared.
    ''' </summary>
    Public Shared Function Biweight(ByVal x As Double) As Double
        'biweight
        If Math.Abs(x) > 4.685 Then
            Biweight = 0
        Else
            Biweight = (1 - ((x / 4.685) ^ 2)) ^ 2
        End If
    End Function
End Class
