' Reaches PAYMENT jobs the way the host does: a PAYMENT.PAYMENT object with the caller's settings,
' children through its accessors, late-bound calls.
Public Class PaymentTests

    <Fact>
    Public Sub CreatedSerieIsSeenByRulesExistSeries()
        Dim host As Object = NewHost("T" & (DateTime.Now.Ticks Mod 10000000).ToString())
        Dim rules As Object = host.RULES()
        Assert.False(rules.ExistSeries("1"))
        Assert.True(host.AP().APSERIES().CreateSerie(Values("APLABEL", "serie", "DATATYPE", "1", "APLEVEL", "0")) > 0)
        Assert.True(rules.ExistSeries("1"))
    End Sub

End Class
