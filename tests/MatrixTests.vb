''' <summary>
''' Matrices and least squares (clsMatrix). Every routine indexes from 1; row, column and
''' element 0 are ignored.
''' </summary>
<TestFixture>
Public Class MatrixTests

    <Test>
    Public Sub InvertMatrix_GivesInverseAndDeterminant()
        ' Row 1 has a zero pivot, so a row swap is needed. det = -4; inverse = adjugate / det.
        Dim m_A(,) As Double = {{0, 0, 0, 0}, {0, 0, 2, 1}, {0, 1, 1, 0}, {0, 2, 0, 1}}
        Dim m_Expected(,) As Double = {{0, 0, 0, 0}, {0, -0.25, 0.5, 0.25}, {0, 0.25, 0.5, -0.25}, {0, 0.5, -1, 0.5}}
        Dim m_Inv(3, 3) As Double, dDet As Double
        Assert.IsTrue(clsMatrix.InvertMatrix(m_A, m_Inv, dDet))
        Assert.AreEqual(-4.0, dDet, 0.000000001)
        Assert.That(m_Inv, NUnit.Framework.Is.EqualTo(m_Expected).Within(0.000000001))
        ' Upper triangular in place: [[2, 4], [0, 5]] gives [[0.5, -0.4], [0, 0.2]].
        Dim m_U(,) As Double = {{0, 0, 0}, {0, 2, 4}, {0, 0, 5}}
        Assert.IsTrue(clsMatrix.InvertMatrixTS(m_U))
        Assert.That(m_U, NUnit.Framework.Is.EqualTo(New Double(,) {{0, 0, 0}, {0, 0.5, -0.4}, {0, 0, 0.2}}).Within(0.000000001))
    End Sub

    <Test>
    Public Sub InvertMatrix_RefusesASingularMatrix()
        Dim m_A(,) As Double = {{0, 0, 0}, {0, 1, 2}, {0, 2, 4}}
        Dim m_Inv(2, 2) As Double
        Assert.IsFalse(clsMatrix.InvertMatrix(m_A, m_Inv))
    End Sub

    <Test>
    Public Sub OverDetLeastSquare_FitsALine()
        ' y = a + b x through (0,1) (1,2) (2,4) (3,4): normal equations 4a + 6b = 11, 6a + 14b = 22
        ' give a = b = 1.1; A^T A = [[4, 6], [6, 14]] = S^T S with S = [[2, 3], [0, Sqrt 5]].
        Dim m_A(,) As Double = {{0, 0, 0}, {0, 1, 0}, {0, 1, 1}, {0, 1, 2}, {0, 1, 3}}
        Dim v_d() As Double = {0, 1, 2, 4, 4}
        Dim v_X(2) As Double, m_S(2, 2) As Double
        Assert.IsTrue(clsMatrix.OverDetLeastSquare(m_A, v_d, v_X, True, m_S))
        Assert.AreEqual(1.1, v_X(1), 0.000000001)
        Assert.AreEqual(1.1, v_X(2), 0.000000001)
        Assert.That(m_S, NUnit.Framework.Is.EqualTo(New Double(,) {{0, 0, 0}, {0, 2, 3}, {0, 0, Math.Sqrt(5)}}).Within(0.000000001))
    End Sub

    ''' <summary>
    ''' y = 1 + 2 x at x = 0 to 10 but for 51 in place of 21 at x = 10. From the residuals of the ordinary
    ''' fit (-3.09 + 3.36 x) the reweighting runs until the outlier's biweight is 0 and the line is exact.
    ''' </summary>
    <Test>
    Public Sub OverDetLeastSquareWeighted_ReweightsUntilTheOutlierIsLeftOut()
        Dim m_A(11, 2) As Double, v_d(11) As Double
        For i As Integer = 1 To 11
            m_A(i, 1) = 1 : m_A(i, 2) = i - 1 : v_d(i) = 1 + 2 * (i - 1)
        Next
        v_d(11) = 51
        Dim v_X(2) As Double, v_r(11) As Double, v_W() As Double = Nothing
        Assert.IsTrue(clsMatrix.OverDetLeastSquare(m_A, v_d, v_X))
        clsMatrix.ComputeErrVect(m_A, v_d, v_X, v_r)
        Assert.IsTrue(clsMatrix.OverDetLeastSquareWeighted(m_A, v_d, v_r, v_X, v_W))
        Assert.AreEqual(1.0, v_X(1), 0.000001)
        Assert.AreEqual(2.0, v_X(2), 0.000001)
        Assert.AreEqual(0.0, v_W(11))
        Assert.AreEqual(-30.0, v_r(11), 0.000001)
    End Sub

End Class
