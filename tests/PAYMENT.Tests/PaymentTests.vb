' Reaches a PAYMENT job the way the host does: a PAYMENT.PAYMENT object with the caller's
' settings, a child through its accessor, one late-bound call.
Public Class PaymentTests

    Private Shared ReadOnly Cs As String = "Server=127.0.0.1;Port=" & If(Environment.GetEnvironmentVariable("MARIADB_PORT"), "3307") & ";User ID=pay;Password=pay;Database="

    <Fact>
    Public Sub RulesExistSeriesThroughPayment()
        Dim cn As New ADODB.Connection
        cn.Open(Cs & "payment")
        cn.Execute("DELETE FROM AP WHERE VPNAME IN ('TESTAP','TESTNOAP')")
        cn.Execute("INSERT INTO AP (VPNAME, DATATYPE) VALUES ('TESTAP', 1)")
        cn.Close()

        Dim host As Object = CreateObject("PAYMENT.PAYMENT")
        host.DsnFi = Cs & "payment"
        host.DsnFiType = 3
        host.Dsn = Cs & "payapp"
        host.EntityName = "TESTAP"
        Dim rules As Object = host.RULES()
        Assert.True(rules.ExistSeries("1"))
    End Sub

End Class
