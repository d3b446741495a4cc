' Reaches PAYMENT jobs the way the host does: a PAYMENT.PAYMENT object with the caller's settings,
' children through its accessors, late-bound calls.
Public Class PaymentTests

    Private Shared ReadOnly Cs As String = "Server=127.0.0.1;Port=" & If(Environment.GetEnvironmentVariable("MARIADB_PORT"), "3307") & ";User ID=pay;Password=pay;Database="

    <Fact>
    Public Sub CreatedSerieIsSeenByRulesExistSeries()
        Dim host As Object = CreateObject("PAYMENT.PAYMENT")
        host.EntityName = "T" & (DateTime.Now.Ticks Mod 10000000).ToString()
        host.UserName = "tester"
        host.DsnFi = Cs & "payment"
        host.DsnFiType = 3
        host.Dsn = Cs & "payapp"
        Dim rules As Object = host.RULES()
        Assert.False(rules.ExistSeries("1"))

        Dim values As Object = CreateObject("PAYMENT.REQUESTDATA")
        values.Add("APLABEL", "serie") : values.Add("DATATYPE", "1") : values.Add("APLEVEL", "0")
        Assert.True(host.AP().APSERIES().CreateSerie(values) > 0)
        Assert.True(rules.ExistSeries("1"))
    End Sub

End Class
