Imports Xunit

Public Class BooleanResultTests

    <Fact>
    Public Sub ToString_ThroughABooleanResultReference_GivesResultMessageAndCode()
        ' The expected text lists the three constructor arguments in the same order: result,
        ' message, then code.
        Dim result As BooleanResult = New BooleanResult(True, "saved", 3)
        Assert.Equal("Result: True, Message: saved, Result Code: 3", result.ToString())
    End Sub

End Class
