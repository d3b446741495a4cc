' Jobs of BATCH, RTRN, PARAMETERS and REPORT reached through PAYMENT.PAYMENT as the host does. Rows that
' other parts create (transfers, batches, files, rates) are written here with plain SQL.
Public Class ImplJobsTests

    ''' <summary>
    ''' The entity name is "J" followed by the tick count modulo 10,000,000, padded to seven digits,
    ''' so it is eight characters long. xUnit builds a new instance for each test, so every test
    ''' works on its own entity's rows, told apart by VPNAME.
    ''' </summary>
    Private ReadOnly m_strEntity As String = "J" & (DateTime.Now.Ticks Mod 10000000).ToString("0000000")

    ''' <summary>
    ''' Inserts a status-1 transfer of type 1 with reference REF1 for this entity. The batch id is
    ''' spliced into the SQL as bare text, so the default "NULL" leaves IDBATCH empty and a caller
    ''' passes an unquoted number. The value Sql returns for the insert is what callers use as the
    ''' new IDTRSVIR.
    ''' </summary>
    Private Function NewTransfer(ByVal p_strAmount As String, ByVal p_strCur As String, Optional ByVal p_strBatch As String = "NULL") As String
        Return Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,IDBATCH,AMOUNT,CURRENCY_AMOUNT,REFERENCE,OP_DATE) VALUES ('" & m_strEntity & "',1,1," & p_strBatch & "," & p_strAmount & ",'" & p_strCur & "','REF1',{fn now()})")
    End Function

    <Fact>
    Public Sub IncidentTypesAndRulesAreCreatedListedChangedAndDeleted()
        Dim rtrn As Object = NewHost(m_strEntity).RTRN()
        rtrn.CreaTypeInc(Values("CODE", "AC04", "LABEL", "Closed account"))
        ' The entity is new for this test, so the first id in ListTypeInc is the type just
        ' created. The withdrawal and distribution rules below are keyed on it.
        Dim idType As String = Tag(rtrn.ListTypeInc("1", "10"), "id")
        Assert.Equal("AC04", Tag(rtrn.ViewTypeInc("MOD", Values("IDTYPEINC", idType)), "code"))
        Assert.True(rtrn.ModTypeInc(Values("IDTYPEINC", idType, "CODE", "AC04", "LABEL", "Account closed")))
        Assert.Equal("Account closed", Tag(rtrn.ListTypeInc("1", "10"), "label"))

        rtrn.CreaRegRetrait(Values("IDTYPEINC", idType, "NB_JOURS", "3", "LABEL", "after 3 days"))
        Dim lstRet As String = rtrn.ListRegRetrait("1", "10")
        Assert.Equal("3", Tag(lstRet, "nbdays"))
        Assert.Equal("3", Tag(rtrn.ViewRegRetrait("MOD", Values("IDREGRET", Tag(lstRet, "id"))), "nbdays"))
        rtrn.CreaRegleRep(Values("IDTYPEINC", idType, "VUNAME", "agent1"))
        Dim lstRep As String = rtrn.ListRegleRep("1", "10")
        Assert.Equal("agent1", Tag(rtrn.ViewRegleRep("MOD", Values("IDREGREP", Tag(lstRep, "id"))), "vuname"))
        ' In ADD mode, ViewRegleRep offers the existing incident types. The CDATA wrappers are
        ' stripped so the code can be matched as plain element text.
        Assert.Contains("<code>AC04</code>", rtrn.ViewRegleRep("ADD", Values()).Replace("<![CDATA[", "").Replace("]]>", ""))

        ' Both rules are deleted before the type they point to. Once all three are gone, each list
        ' has no row, and Tag reports that as Nothing.
        rtrn.DelRegRetraitUnit(Values("IDREGRET", Tag(lstRet, "id")))
        rtrn.DelRegleRepUnit(Values("IDREGREP", Tag(lstRep, "id")))
        rtrn.DelTypeIncUnit(Values("IDTYPEINC", idType))
        Assert.Null(Tag(rtrn.ListRegRetrait("1", "10"), "id"))
        Assert.Null(Tag(rtrn.ListRegleRep("1", "10"), "id"))
        Assert.Null(Tag(rtrn.ListTypeInc("1", "10"), "id"))
    End Sub

    <Fact>
    Public Sub IncidentTypesAreKeptForAnEntityOfTenCharacters()
        ' Appending "10" makes the name ten characters: "J", seven digits and "10". This checks
        ' that a name of that length is stored and read back whole.
        Dim rtrn As Object = NewHost(m_strEntity & "10").RTRN()
        rtrn.CreaTypeInc(Values("CODE", "AC04", "LABEL", "Closed account"))
        Assert.Equal("AC04", Tag(rtrn.ListTypeInc("1", "10"), "code"))
    End Sub

    <Fact>
    Public Sub SignalledIncidentsAreListedTypedDistributedWithdrawnAndCancelled()
        Dim rtrn As Object = NewHost(m_strEntity).RTRN()
        Dim idTrs As String = NewTransfer("10", "EUR")
        ' The transfer's own id is used as the file id and the remittance is 1, so the per-file
        ' incident listing can reach the transfer through PAYCORRID.
        Sql("INSERT INTO PAYCORRID (IDFIC,IDREMISE,IDTRSVIR) VALUES (" & idTrs & ",1," & idTrs & ")")
        rtrn.CreaTypeInc(Values("CODE", "MS03", "LABEL", "No reason"))
        Dim idType As String = Tag(rtrn.ListTypeInc("1", "10"), "id")
        rtrn.CreaRegleRep(Values("IDTYPEINC", idType, "VUNAME", "agent1"))
        ' The same id appears twice in the comma list, so one transfer gets two incidents. That is
        ' why both counts below read 2.
        rtrn.SignalInc(Values("IDTRSVIR", idTrs & "," & idTrs, "CODE", "MS03", "CAUSE", "bank return"))

        Assert.Equal("2", Tag(rtrn.LstIncRm("1", "", "1", "10"), "nbinc"))
        Assert.Equal("2", Tag(rtrn.LstIncFile("1", "", "", "1", "10"), "nbinc"))
        ' Typing finds both MS03 incidents and assigns both to agent1 through the distribution
        ' rule created above.
        Assert.Equal("<typage><nbtype>2</nbtype><nbrep>2</nbrep></typage>", rtrn.RunTypageInc())
        Dim lst As String = rtrn.LstIncTrs("1", " WHERE VIR.IDTRSVIR = " & idTrs, "1", "10")
        Assert.Equal("No reason", Tag(lst, "type"))
        Assert.Equal("agent1", Tag(lst, "vuname_rep"))

        Dim idInc As String = Tag(lst, "idinc")
        ' One incident is cancelled before any withdrawal rule exists. With NB_JOURS 0, the
        ' automatic run then withdraws only the other one, giving nb 1, and the list shows the two
        ' incidents with different statuses.
        rtrn.AnnulInc(Values("IDINC", idInc))
        rtrn.CreaRegRetrait(Values("IDTYPEINC", idType, "NB_JOURS", "0"))
        Assert.Equal("<retraite><nb>1</nb></retraite>", rtrn.RunRetraiteAuto())
        lst = rtrn.LstIncTrs("1", "", "1", "10")
        Assert.Contains("<idinc>" & idInc & "</idinc><idtrsvir>" & idTrs & "</idtrsvir>", lst)
        Assert.Contains("<status>2</status>", lst)
        Assert.Contains("<status>1</status>", lst)
    End Sub

    <Fact>
    Public Sub IncidentJobsRefuseUnknownOrEmptyIds()
        Dim rtrn As Object = NewHost(m_strEntity).RTRN()
        ' Each job checks its ids before acting, and the error message carries the resource key
        ' asserted here. A deletion with no parameters fails as well.
        Assert.Contains("IDS_RTRN_UNKNOWN_TRS", Assert.ThrowsAny(Of Exception)(Sub() rtrn.SignalInc(Values("IDTRSVIR", "-1", "CODE", "AC04"))).Message)
        Assert.Contains("IDS_RTRN_NOT_FOUND", Assert.ThrowsAny(Of Exception)(Sub() rtrn.ViewTypeInc("MOD", Values("IDTYPEINC", "-1"))).Message)
        Assert.Contains("IDS_RTRN_UNKNOWN_TYPE", Assert.ThrowsAny(Of Exception)(Sub() rtrn.CreaRegRetrait(Values("IDTYPEINC", "-1", "NB_JOURS", "1"))).Message)
        Assert.Contains("IDS_RTRN_NO_ID", Assert.ThrowsAny(Of Exception)(Sub() rtrn.RetraitInc(Values("IDINC", ""))).Message)
        Assert.ThrowsAny(Of Exception)(Sub() rtrn.DelTypeIncUnit(Values()))
    End Sub

    <Fact>
    Public Sub BaseUrlsAreCreatedListedAndDeleted()
        Dim param As Object = NewHost(m_strEntity).PARAMETERS()
        param.CreaBaseUrl(Values("URLBASE", "https://docs.example/", "LABEL", "docs"))
        Dim lst As String = param.LstBaseUrl("1", "10")
        Assert.Equal("https://docs.example/", Tag(lst, "url"))
        ' The first deletion returns True. The second finds no row for the same id and returns
        ' False. A URL made only of blanks is refused with its own key.
        Assert.True(param.DelBaseUrl(Values("IDURL", Tag(lst, "id"))))
        Assert.False(param.DelBaseUrl(Values("IDURL", Tag(lst, "id"))))
        Assert.Contains("IDS_PARAM_URL_EMPTY", Assert.ThrowsAny(Of Exception)(Sub() param.CreaBaseUrl(Values("URLBASE", " "))).Message)
    End Sub

    <Fact>
    Public Sub ChartDataConvertsAmountsIntoTheReferenceCurrency()
        ' EUR becomes the entity's reference currency and USD gets a rate of 2. JPY has no rate.
        Sql("INSERT INTO DEVISE_REF_WEB (VPNAME,DEVISE) VALUES ('" & m_strEntity & "','EUR')",
            "INSERT INTO COURS_DEVISE_WEB (VPNAME,DEVISE,COURS,MAJDATE,MAJSTATUS) VALUES ('" & m_strEntity & "','USD',2,{fn now()},1)")
        NewTransfer("100", "EUR") : NewTransfer("50", "USD") : NewTransfer("7", "JPY")
        Dim chart As String = NewHost(m_strEntity).REPORT().GetChartData("1", "")
        ' Worked total: 100 EUR plus 50 USD divided by the rate 2 gives 125. JPY is counted in nb
        ' (3) but left out of the amount, and it is reported under nc as a currency without a
        ' rate.
        Assert.Contains("<item><s>1</s><nb>3</nb><amount>125</amount></item>", chart)
        Assert.Contains("<nc><c>JPY</c></nc>", chart)
        ' With USD as the target currency, the same total becomes 125 times 2, which is 250.
        Assert.Contains("<amount>250</amount>", NewHost(m_strEntity).REPORT().GetChartData("1", "USD"))
    End Sub

    <Fact>
    Public Sub BatchHistoryListsTheEntitysBatchesAndTheirStatuses()
        Dim idBatch As String = Sql("INSERT INTO PAYBATCH (FILENAME,APP_ORI,APP_DESC,STATUS,RANDOM,REC_DATE,DATE_TIME_CREAT,VUNAME,IMPLEVEL,IMPSOURCE,IMPTYPE) VALUES ('f.xml','XBE','desc',2,1,{fn now()},{fn now()},'tester',0,1,1)")
        ' Two status rows are written on different days. The expected history shows the status-2
        ' row with another item after it, so the later status comes first.
        Sql("INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES (" & idBatch & ",0,{ts '2030-01-01 10:00:00'},'tester','Test User')",
            "INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES (" & idBatch & ",2,{ts '2030-01-02 10:00:00'},'tester','Test User')")
        ' The transfer carries the batch id, and HstList is expected to return that batch as its
        ' first row for this entity.
        NewTransfer("10", "EUR", idBatch)
        Dim batch As Object = NewHost(m_strEntity).BATCH()
        Assert.Equal(idBatch, Tag(batch.HstList("1", "10", "1", ""), "idbatch"))
        Assert.Contains("<s>2</s><su>tester</su><sf><![CDATA[Test User]]></sf></item><item><sd>", batch.HstViewList(idBatch))
        ' List runs the SELECT it is given. It returns the column names, then each row with every
        ' value in CDATA, plus the row count in numelmnt.
        Dim lst As String = batch.List("Batches", "help", "SELECT IDBATCH,APP_DESC FROM PAYBATCH WHERE IDBATCH = " & idBatch, "1", "10")
        Assert.Contains("<cols><c>IDBATCH</c><c>APP_DESC</c></cols><row><c><![CDATA[" & idBatch & "]]></c><c><![CDATA[desc]]></c></row>", lst)
        Assert.Contains("<numelmnt>1</numelmnt>", lst)
        ' An empty batch id is refused.
        Assert.ThrowsAny(Of Exception)(Sub() batch.HstViewList(""))
    End Sub

End Class
