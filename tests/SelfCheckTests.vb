''' <summary>
''' The program's own self-checks return the number of the first step that went wrong, 0 when none.
''' </summary>
Public Class SelfCheckTests

    <Fact>
    Public Sub StringFunctionsSelfCheckPasses()
        Assert.Equal(0, Test_String_Functions())
    End Sub

    <Fact>
    Public Sub TestLineBusinessRuleSelfChecksPass()
        Dim testLine As New CInputCSVFileTestLine
        Assert.Equal(0, testLine.TestDataAndDataDescriptorPresenceOrAbsenceBusinessRules())
        Assert.Equal(0, testLine.TestDataAndDataDescriptorCompatibilityBusinessRules())
        Assert.Equal(0, testLine.TestDataAndDataDescriptorCrossCompatibilityBusinessRules())
    End Sub

End Class
