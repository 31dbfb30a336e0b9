Imports Xunit

Public Class UserAccountIdentifierTests

    <Fact>
    Public Sub EqualsNeedsBothNames()
        Dim Bob As New UserAccountIdentifier("bob", "po1")

        ' Equality and the hash code both cover the user and the postoffice, so a fresh equal
        ' identifier is found in the set.
        Assert.True(Bob.Equals(New UserAccountIdentifier("bob", "po1")))
        Assert.Contains(New UserAccountIdentifier("bob", "po1"), New HashSet(Of UserAccountIdentifier) From {Bob})
        Assert.False(Bob.Equals(New UserAccountIdentifier("bob", "po2")))
        Assert.False(Bob.Equals(New UserAccountIdentifier("ann", "po1")))
        Assert.False(Bob.Equals(Nothing))
        ' Even a string with the same text is not equal, although ToString produces exactly that
        ' text.
        Assert.False(Bob.Equals("bob@po1"))
        Assert.Equal("bob@po1", Bob.ToString())
    End Sub
End Class
