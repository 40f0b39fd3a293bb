Imports VBdocmanNET

''' <summary>
''' Rules of the code store's parts, called directly.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub ParameterIsByValUnlessDeclaredByRef()
        Assert.True(New Parameter("count As Integer").isByVal)
        Assert.True(New Parameter("ByVal count As Integer").isByVal)
        Assert.False(New Parameter("ByRef count As Integer").isByVal)
    End Sub

    <Fact>
    Public Sub WrapperCollectionRefusesADuplicateKey()
        Dim col As New WrapperCollection
        col.Add(New Wrapper, "a")
        Assert.Throws(Of ArgumentException)(Sub() col.Add(New Wrapper, "a"))
        Assert.Equal(1, col.Count)
    End Sub
End Class
