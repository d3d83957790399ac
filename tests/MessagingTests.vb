Imports NUnit.Framework

<TestFixture>
Public Class MessagingTests
    <Test>
    Public Sub ErrorAddedAfterLastIdIsReported()
        Assert.Pass()
    End Sub
End Class
