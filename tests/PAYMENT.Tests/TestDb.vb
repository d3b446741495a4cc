' What the test classes share: the MariaDB on 127.0.0.1 (port MARIADB_PORT, else 3307), a PAYMENT.PAYMENT
' with the caller's settings as the host sets it up, request data, plain SQL for the rows other parts
' write, and the text of one element of a job's XML.
Friend Module TestDb

    Friend ReadOnly Cs As String = "Server=127.0.0.1;Port=" & If(Environment.GetEnvironmentVariable("MARIADB_PORT"), "3307") & ";User ID=pay;Password=pay;Database="

    Friend Function NewHost(ByVal p_strEntity As String, Optional ByVal p_strUser As String = "tester") As Object
        Dim host As Object = CreateObject("PAYMENT.PAYMENT")
        host.EntityName = p_strEntity
        host.FullEntityName = "Test Entity"
        host.UserName = p_strUser
        host.FullUserName = "Test User"
        host.DsnFi = Cs & "payment"
        host.DsnFiType = 3
        host.Dsn = Cs & "payapp"
        host.InstallPath = IO.Path.GetDirectoryName(GetType(Global.PAYMENT.PAYMENT).Assembly.Location)
        Return host
    End Function

    ''' <summary>A host whose DsnFi allows one pooled connection, in a pool of its own name.</summary>
    Friend Function OnePoolHost(ByVal p_strEntity As String, ByVal p_strPool As String) As Object
        Dim host As Object = NewHost(p_strEntity)
        host.DsnFi = Cs & "payment;Maximum Pool Size=1;Connection Timeout=2;Application Name=" & p_strPool
        Return host
    End Function

    Friend Function Values(ParamArray p_arrPairs() As String) As Object
        Dim l_oValues As Object = CreateObject("PAYMENT.REQUESTDATA")
        For i As Integer = 0 To p_arrPairs.Length - 1 Step 2
            l_oValues.Add(p_arrPairs(i), p_arrPairs(i + 1))
        Next
        Return l_oValues
    End Function

    ''' <summary>
    ''' Runs the statements on the database p_strDb. After a query: the first column of its first row
    ''' (Nothing for no row); else the last generated id.
    ''' </summary>
    Friend Function SqlOn(ByVal p_strDb As String, ParamArray p_arrSql() As String) As String
        Dim l_oCnx As New ADODB.Connection
        l_oCnx.Open(Cs & p_strDb)
        Try
            Dim l_oRs As ADODB.Recordset = Nothing
            For Each l_strSql As String In p_arrSql
                l_oRs = l_oCnx.Execute(l_strSql)
            Next
            If l_oRs IsNot Nothing AndAlso l_oRs.State = 1 Then Return If(l_oRs.EOF, Nothing, l_oRs.Fields(0).Value.ToString())
            Return l_oCnx.Execute("SELECT LAST_INSERT_ID() AS ID").Fields("ID").Value.ToString()
        Finally
            l_oCnx.Close()
        End Try
    End Function

    ''' <summary>SqlOn the database payment.</summary>
    Friend Function Sql(ParamArray p_arrSql() As String) As String
        Return SqlOn("payment", p_arrSql)
    End Function

    ''' <summary>The text of the first element p_strTag, CDATA marks left out; Nothing when there is none.</summary>
    Friend Function Tag(ByVal p_strXml As String, ByVal p_strTag As String) As String
        Dim l_iStart As Integer = p_strXml.IndexOf("<" & p_strTag & ">")
        If l_iStart < 0 Then Return Nothing
        l_iStart += p_strTag.Length + 2
        Return p_strXml.Substring(l_iStart, p_strXml.IndexOf("</" & p_strTag & ">", l_iStart) - l_iStart).Replace("<![CDATA[", "").Replace("]]>", "")
    End Function

End Module
