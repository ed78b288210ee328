Imports Xunit

Public Class ConversionTests
    <Fact>
    Public Sub ConversionsAreSafeForNothingDBNullAndText()
        Assert.Equal("", SydaRa.Conversion.ToText(DBNull.Value))
        Assert.Equal(0, SydaRa.Conversion.ToInteger("abc"))
        Assert.Equal(12, SydaRa.Conversion.ToInteger("12"))
        Assert.False(SydaRa.Conversion.ToBoolean(Nothing))
        Assert.True(SydaRa.Conversion.ToBoolean("True"))
        Assert.Equal(0.0, SydaRa.Conversion.ToDouble("x"))
        Assert.Equal(Nothing, SydaRa.Conversion.ToDate("not a date"))
    End Sub
End Class
