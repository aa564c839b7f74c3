Public Class ConversionTests
    <Fact>
    Public Sub Conversions()
        Assert.Equal(0.0F, DB.Db.F2C(32))
        Assert.Equal(18.3F, DB.Db.F2C(65))
        Assert.Equal(1013.2, DB.Db.Hg2hPa(29920), 1)
        Assert.Equal(2.54, DB.Db.In2cm(1), 2)
        Assert.Equal(1012.05F, DB.Db.Prel(1000, 100), 2)
        Assert.Equal(1000.0F, DB.Db.Barom(DB.Db.Prel(1000, 100), 100), 2)
    End Sub
End Class
