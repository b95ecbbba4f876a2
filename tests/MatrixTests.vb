''' <summary>
''' J27 matrices and least squares (clsMatrix). Every routine indexes from 1; row, column and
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

End Class
