Imports Xunit
Imports eTest_Histogram

Public Class BinaryConversionTests

    <Fact>
    Public Sub VoltToBinaryGivesTheCodeOnTheScale()
        Assert.Equal(32768, VoltToBinary(10, -10, 16, 0))
        ' -10 V is the bottom of the scale, so (-10 - -10) / 20 * 65536 gives code 0.
        Assert.Equal(0, VoltToBinary(10, -10, 16, -10))
        ' 2.5 V on ±10 V at 12 bits: 12.5 / 20 * 4096 = 2560
        Assert.Equal(2560, VoltToBinary(10, -10, 12, 2.5))
    End Sub

End Class
