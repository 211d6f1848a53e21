Public Class Test_Class_Standard

    ''' <summary>The rule that the automatic password's seed and password rest on.</summary>
    <Fact>
    Public Sub 桁調整and乱数化は素数を掛けるか割るかして桁数を揃える()
        Dim CF_標準 As New Class_Standard

        Assert.Equal(49852UL, CF_標準.桁調整and乱数化(412, 5, 11))
        Assert.Equal(3835UL, CF_標準.桁調整and乱数化(49852, 4, 13))
        Assert.Equal(1234UL, CF_標準.桁調整and乱数化(1234, 4, 7))
        Assert.Equal(129UL, CF_標準.桁調整and乱数化(99, 3, 13))
        Assert.Equal(0UL, CF_標準.桁調整and乱数化(0, 4, 7))
    End Sub

End Class
