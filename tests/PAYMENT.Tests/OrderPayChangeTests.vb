' Jobs of THIRDPARTY (BENEFICIARY), ORDERPAY, CHANGE and CRM (CONSTITUTE) reached through PAYMENT.PAYMENT
' as the host does. Rows that other parts create (beneficiaries, users, categories, transfers) are
' written here with plain SQL.
Public Class OrderPayChangeTests

    Private Shared ReadOnly Cs As String = "Server=127.0.0.1;Port=" & If(Environment.GetEnvironmentVariable("MARIADB_PORT"), "3307") & ";User ID=pay;Password=pay;Database="
    Private ReadOnly m_strEntity As String = "K" & (DateTime.Now.Ticks Mod 10000000).ToString("0000000")

    Private Function NewHost(Optional ByVal p_strEntity As String = Nothing) As Object
        Dim host As Object = CreateObject("PAYMENT.PAYMENT")
        host.EntityName = If(p_strEntity, m_strEntity)
        host.UserName = "tester"
        host.FullUserName = "Test User"
        host.DsnFi = Cs & "payment"
        host.DsnFiType = 3
        host.Dsn = Cs & "payapp"
        Return host
    End Function

    Private Shared Function Values(ParamArray p_arrPairs() As String) As Object
        Dim l_oValues As Object = CreateObject("PAYMENT.REQUESTDATA")
        For i As Integer = 0 To p_arrPairs.Length - 1 Step 2
            l_oValues.Add(p_arrPairs(i), p_arrPairs(i + 1))
        Next
        Return l_oValues
    End Function

    ''' <summary>Runs the statements on payment; returns the first column of the last one's first row.</summary>
    Private Shared Function Sql(ParamArray p_arrSql() As String) As String
        Dim l_oCnx As New ADODB.Connection
        l_oCnx.Open(Cs & "payment")
        Try
            Dim l_oRs As ADODB.Recordset = Nothing
            For Each l_strSql As String In p_arrSql
                l_oRs = l_oCnx.Execute(l_strSql)
            Next
            If l_oRs Is Nothing OrElse l_oRs.State = 0 OrElse l_oRs.EOF Then Return Nothing
            Return l_oRs.Fields(0).Value.ToString()
        Finally
            l_oCnx.Close()
        End Try
    End Function

    Private Shared Function B64(ByVal p_strText As String) As String
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(p_strText))
    End Function

    <Fact>
    Public Sub BeneficiaryAccessCreationOptionsAndListsFollowTheSettings()
        Dim e As String = m_strEntity
        Sql("INSERT INTO BENEF (VPNAME,BENEF_NAME,BENEF_LABEL,BENEF_RIB,BENEF_BANK_COUNTRY,SOURCE) VALUES ('" & e & "','BEN1','Alpha','FR76300010079412345678901','FR',0),('" & e & "','BEN2','Alps','DE89370400440532013000','DE',1)",
            "INSERT INTO UTILS (VPNAME,VUNAME,NOM_UTIL,PRENOM_UTIL) VALUES ('" & e & "','jdoe','Doe','John')",
            "INSERT INTO AFBLACKLISTBENEF (VPNAME,BENEF_RAISOC) VALUES ('" & e & "','Alps')")
        Dim benef As Object = NewHost().THIRDPARTY()
        ' ALL grants every beneficiary of the request but those the selection removes.
        benef.SetBenefAccess("CP" & e, Values("NB_REF_ALL", "ALL", "NB_REF_RQ", B64("SELECT BENEF_NAME FROM BENEF WHERE VPNAME='" & e & "'"), "NB_REF_RMV", "x&BEN2=BEN2"))
        benef.SetCreaBenefOption("CP" & e, Values("ACTIF", "1", "ACCESS", "0"))
        Dim lst As String = benef.LstBenefAccess("CP" & e, "1", "10")
        Assert.Contains("<row a=""1""><id>42454E31</id>", lst)
        Assert.Contains("<row a=""0""><id>42454E32</id>", lst)
        Assert.Contains("<opt><actif>1</actif><acccess>0</acccess></opt>", lst)

        benef.SetBenefUsrAccess(Values("NB_REF_ALL", "ALL", "NB_REF_RQ", B64("SELECT VUNAME FROM UTILS WHERE VPNAME='" & e & "'")))
        Assert.Contains("<row a=""1""><id>6A646F65</id><desc><![CDATA[jdoe - Doe John]]></desc>", benef.LstUsrCreaBenef("1", "10"))
        ' A blacklisted label is left out of the label list.
        Assert.Contains("<numelmnt>1</numelmnt>", benef.LstElmntBenef("BENEF_LABEL", "Al", "1", "10"))
        Assert.Contains("<id>BEN2</id>", benef.LstBenefExclu("1", "10", " AND BENEF.SOURCE = 1"))
    End Sub

    <Fact>
    Public Sub DefaultRulesAndCategoryAccessOfPaymentOrders()
        Dim e As String = m_strEntity, sub1 As String = "S" & e
        Dim idCat As String = Sql("INSERT INTO CAT_TRANS_PAY (IDCAT,VPNAME,LIBELLE,TYPETRANS,RESCP,GENERIC) SELECT COALESCE(MAX(IDCAT),0)+1,'" & e & "','OPCAT',7,0,0 FROM CAT_TRANS_PAY",
                                  "SELECT IDCAT FROM CAT_TRANS_PAY WHERE VPNAME='" & e & "'")
        Sql("INSERT INTO CAT_TRANS_PAY (IDCAT,VPNAME,LIBELLE,TYPETRANS) VALUES (" & idCat & "+1,'" & e & "','VIRCAT',2)",
            "INSERT INTO ENTITE (VPNAME,NOM,NAME_CP) VALUES ('" & sub1 & "','Subsidiary','" & e & "')")
        Dim op As Object = NewHost().ORDERPAY()
        Assert.Contains("<n><![CDATA[" & sub1 & "]]></n>", op.LstApplicant("1", "10"))
        Assert.Equal("<cat><row><id>" & (CLng(idCat) + 1) & "</id><desc><![CDATA[VIRCAT]]></desc><t>2</t></row></cat>", op.LstCat())

        op.CreaDefRule(Values("libcat", "OPCAT", "applicant", sub1, "currency", "EUR;USD", "cattrans", idCat), "1")
        Dim lst As String = op.LstDefCatRule("OPCAT", "1", "1", "10")
        Assert.Contains("<numelmnt>2</numelmnt>", lst)
        Dim idDef As String = Sql("SELECT MIN(IDDEF) FROM ORDERPAYDEF WHERE IDCAT=" & idCat)
        Assert.True(op.MdfValDefRule(Values("IDCATCORRESP (i)", (CLng(idCat) + 1).ToString()), CLng(idDef)))
        Assert.Contains("<row id=""" & idDef & """><idcat>" & idCat & "</idcat><app><![CDATA[" & sub1 & "]]></app><cur>EUR</cur><pbp></pbp><idcatcorresp id=""" & (CLng(idCat) + 1) & """><![CDATA[VIRCAT]]>", op.LstDefCatRule("OPCAT", "1", "1", "10"))

        op.SetCatAccess(sub1, Values("NB_REF_ALL", "ALL", "NB_REF_RQ", B64(idCat)))
        Assert.Contains("<row a=""1""><id>" & idCat & "</id>", op.LstCatAccess(sub1, "1", "10"))
        Assert.Contains("<item id=""" & idCat & """><label><![CDATA[OPCAT]]></label></item>", NewHost(sub1).ORDERPAY().GetSelectPage(Values("TYPE", "CATEGTRANS", "WORD", "op")))
        ' The rules of an applicant that has access to the category are kept.
        op.DelDefRule(Values("libcat", "OPCAT", "trule", "1", "NB_REF", "x&" & idDef & "=" & idDef))
        Assert.Equal("2", Sql("SELECT COUNT(*) FROM ORDERPAYDEF WHERE IDCAT=" & idCat))
        Sql("DELETE FROM ORDERPAYACCESS WHERE VPNAME='" & sub1 & "'")
        op.DelDefRule(Values("libcat", "OPCAT", "trule", "1", "NB_REF", "x&" & idDef & "=" & idDef))
        Assert.Equal("1", Sql("SELECT COUNT(*) FROM ORDERPAYDEF WHERE IDCAT=" & idCat))
    End Sub

    Private Shared Function PageFile() As String
        Dim l_strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "orderpay-page.xml")
        Dim l_sb As New Text.StringBuilder("<page><tab><fields><f v=""0"" rpt=""0"" pk=""1""><db input=""IDTRS"" type=""INTEGER"" rpt="""">IDTRSVIR</db></f>")
        For Each l_strField As String In {"DATE_TIME_CREAT:DATE", "RANDOM:INTEGER", "STATUS:INTEGER", "VPNAME:STRING", "VUNAME:STRING", "VIR_TYPE:INTEGER"}
            l_sb.Append("<f v=""0"" rpt=""0"" pk=""0""><db input="""" type=""" & l_strField.Split(":"c)(1) & """ rpt="""">" & l_strField.Split(":"c)(0) & "</db></f>")
        Next
        For Each l_strField As String In {"ACCT_FROM:OBX_ACCOUNT:STRING", "AMOUNT:AMOUNT:AMOUNT", "CURRENCY_AMOUNT:CURRENCY:STRING", "OP_DATE:OP_DATE:DATE", "REFERENCE:REFERENCE:STRING"}
            Dim l_arr() As String = l_strField.Split(":"c)
            l_sb.Append("<f v=""1"" rpt=""0"" pk=""0""><db input=""" & l_arr(1) & """ type=""" & l_arr(2) & """ rpt="""">" & l_arr(0) & "</db></f>")
        Next
        IO.File.WriteAllText(l_strFile, l_sb.Append("</fields></tab></page>").ToString())
        Return l_strFile
    End Function

    <Fact>
    Public Sub PaymentOrderIsCreatedDisplayedAndModified()
        Dim op As Object = NewHost().ORDERPAY()
        Dim rpt As String = op.CreateOrderPay(Values("OBX_ACCOUNT", "ACC1", "AMOUNT", "125.50", "CURRENCY", "EUR", "OP_DATE", "03/03/2027", "REFERENCE", "OP-1", "NBFACTURE", ""), PageFile())
        Dim id As String = Sql("SELECT IDTRSVIR FROM ORDERPAYDATA WHERE VPNAME='" & m_strEntity & "' AND STATUS=1 AND VIR_TYPE=7 AND VUNAME='tester' AND ACCT_FROM='ACC1' AND AMOUNT=125.5 AND OP_DATE='2027-03-03'")
        Assert.Contains("<item i=""IDTRS""><![CDATA[" & id & "]]></item>", rpt)
        Dim view As String = op.DisplayOrderPay(id, PageFile())
        Assert.Contains("<item name=""REFERENCE""><![CDATA[OP-1]]></item>", view)
        Assert.Contains("<item name=""OP_DATE""><![CDATA[03/03/2027]]></item>", view)

        op.MdfOrderPay(Values("IDTRS", id, "OBX_ACCOUNT", "ACC1", "AMOUNT", "99", "CURRENCY", "USD", "OP_DATE", "04/04/2027", "REFERENCE", "OP-2", "NBFACTURE", "1", "DATEFACT_1", "02/02/2027", "MONTANTPAYE_1", "99", "REFINTERNE_1", "INV1"), PageFile())
        Assert.Equal("OP-2 USD 2027-04-04", Sql("SELECT CONCAT(REFERENCE,' ',CURRENCY_AMOUNT,' ',DATE(OP_DATE)) FROM ORDERPAYDATA WHERE IDTRSVIR=" & id))
        Assert.Equal("INV1", Sql("SELECT REFINTERNE FROM ORDERPAYFACT WHERE IDTRSVIR=" & id & " AND NUMLIGFACT=1"))
        Assert.Equal("2", Sql("SELECT COUNT(*) FROM ORDERPAYSTATUS WHERE IDTRSVIR=" & id & " AND STATUS=1"))
    End Sub

End Class
