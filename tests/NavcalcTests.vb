<TestFixture>
Public Class NavcalcTests
    <Test>
    Public Sub Placeholder()
        Assert.Pass()
    End Sub
End Class
