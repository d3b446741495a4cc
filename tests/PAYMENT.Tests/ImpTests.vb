' Import jobs (IMP) reached through PAYMENT.PAYMENT as the host does, with the files they read
' written here. Rows that other parts create (entity, bank, account, category, profile) are written
' with plain SQL.
' Makes remittances, so it is not run beside MandatHistoryTests (see there).
<Collection("Remittances")>
Public Class ImpTests

    ''' <summary>
    ''' Ticks modulo 10,000,000, padded to seven digits, give each test its own entity name, such as
    ''' "I0123456"; xUnit builds a new instance for each test, so every Fact writes its rows under a
    ''' fresh name.
    ''' </summary>
    Private ReadOnly m_strEntity As String = "I" & (DateTime.Now.Ticks Mod 10000000).ToString("0000000")
    ''' <summary>
    ''' A temp folder named after the entity holds every file a test writes or reads, so the fixed
    ''' names rej.xml, suc.xml and the others never clash between tests; within one test each call
    ''' overwrites them.
    ''' </summary>
    Private ReadOnly m_strDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), m_strEntity)).FullName

    ''' <summary>
    ''' Prepends the UTF-8 declaration and returns the full path, so a file can be built inline as
    ''' the last argument of an import call.
    ''' </summary>
    Private Function File(ByVal p_strName As String, ByVal p_strXml As String) As String
        Dim l_strPath As String = IO.Path.Combine(m_strDir, p_strName)
        IO.File.WriteAllText(l_strPath, "<?xml version=""1.0"" encoding=""UTF-8""?>" & p_strXml)
        Return l_strPath
    End Function

    ''' <summary>
    ''' The one code fills both the identification code and the beneficiary name, and the bank BIC
    ''' is fixed; IBAN_key takes characters three and four of the IBAN, for example "14" from
    ''' "FR14…".
    ''' </summary>
    Private Function Benef(ByVal p_strCode As String, ByVal p_strCountry As String, ByVal p_strIban As String) As String
        Return "<beneficiary><type>CREDIT</type><identification><identification_code>" & p_strCode & "</identification_code><beneficiary_name>" & p_strCode &
            "</beneficiary_name></identification><beneficiary_bank><BIC_code>BNPAFRPP</BIC_code><country_code>" & p_strCountry &
            "</country_code></beneficiary_bank><beneficiary_account><identifier_type>IBAN</identifier_type><IBAN_key>" & p_strIban.Substring(2, 2) &
            "</IBAN_key><local_account_identifier>" & p_strIban & "</local_account_identifier></beneficiary_account></beneficiary>"
    End Function

    <Fact>
    Public Sub BeneficiariesWithIbansAreCreatedWithTheirNationalAccounts()
        Dim l_iCrea, l_iMod, l_iRej As Integer
        Dim imp As Object = NewHost(m_strEntity, "u" & m_strEntity).IMPORTATION()
        ' The three created, modified and rejected counts come back through the variables, which
        ' is why they are read after the call.
        imp.Benef(IO.Path.Combine(m_strDir, "rej.xml"), IO.Path.Combine(m_strDir, "suc.xml"), 0, l_iCrea, l_iMod, l_iRej,
                  File("benef.xml", "<beneficiary_list>" & Benef("SUP1", "FR", "FR1420041010050500013M02606") & Benef("SUP2", "DE", "DE89370400440532013000") &
                  Benef("SUP3", "FR", "FR1420041010050500013M02607") & "</beneficiary_list>"))
        ' SUP1 and SUP2 are created, nothing exists yet to modify, and SUP3 is the single reject.
        Assert.Equal({2, 0, 1}, {l_iCrea, l_iMod, l_iRej})
        ' The mistyped IBAN fails its conversion; the reject shows the account as given.
        Assert.Contains("<b_rib><![CDATA[FR1420041010050500013M02607]]></b_rib>", IO.File.ReadAllText(IO.Path.Combine(m_strDir, "rej.xml")))
        Dim l_strSuccess As String = IO.File.ReadAllText(IO.Path.Combine(m_strDir, "suc.xml"))
        ' The success report keeps the account without its first four IBAN characters: "FR14" plus
        ' "20041010050500013M02606" leaves the national part.
        Assert.Contains("<b_rib><![CDATA[20041010050500013M02606]]></b_rib>", l_strSuccess)
        ' The same holds for a German IBAN: "DE89" is dropped from "DE89370400440532013000".
        Assert.Contains("<b_rib><![CDATA[370400440532013000]]></b_rib>", l_strSuccess)
    End Sub

    <Fact>
    Public Sub AnAccountSwitchReportMovesTheBeneficiaryToItsNewIban()
        Dim l_iMod, l_iRej As Integer
        Dim imp As Object = NewHost(m_strEntity, "u" & m_strEntity).IMPORTATION()
        ' Literal zeros fill the count arguments here because only the beneficiary row matters; it
        ' has to exist before the switch report can move it.
        imp.Benef(IO.Path.Combine(m_strDir, "rej.xml"), IO.Path.Combine(m_strDir, "suc.xml"), 0, 0, 0, 0, File("benef.xml", "<beneficiary_list>" & Benef("SUP1", "FR", "FR1420041010050500013M02606") & "</beneficiary_list>"))
        ' Each element starts on its own line after a line feed, so the reader must cope with
        ' whitespace between elements. The report matches SUP1 by its old IBAN and gives the new
        ' IBAN and BIC.
        imp.BenefFromRCD(IO.Path.Combine(m_strDir, "rej.xml"), IO.Path.Combine(m_strDir, "suc.xml"), l_iMod, l_iRej, File("rcd.xml", vbLf & "<Document>" & vbLf &
            "<Assgnmt><MsgId>M" & m_strEntity & "</MsgId><Assgne><Pty><Id><OrgId><Othr><Id>ACC1</Id></Othr></OrgId></Id></Pty></Assgne></Assgnmt>" & vbLf &
            "<Mod><Id>MOD1</Id><OrgnlPtyAndAcctId><Acct><IBAN>FR1420041010050500013M02606</IBAN></Acct></OrgnlPtyAndAcctId>" & vbLf &
            "<UpdtdPtyAndAcctId><Pty><Nm>SUP1</Nm></Pty><Acct><IBAN>FR7630001007941234567890185</IBAN></Acct><Agt><FinInstnId><BICFI>BDFEFRPP</BICFI></FinInstnId></Agt></UpdtdPtyAndAcctId></Mod>" & vbLf & "</Document>"))
        ' One beneficiary is modified and none is rejected.
        Assert.Equal({1, 0}, {l_iMod, l_iRej})
        ' The new IBAN "FR76…" appears as its national part "30001007941234567890185".
        Assert.Contains("<b_rib><![CDATA[30001007941234567890185]]></b_rib>", IO.File.ReadAllText(IO.Path.Combine(m_strDir, "suc.xml")))
    End Sub

    <Fact>
    Public Sub AnIndentedNamespacedSwitchReportKeepsTheOldBicAndIsRefusedByNameWhenReadAgain()
        Dim l_iMod, l_iRej As Integer
        Dim l_strRej As String = IO.Path.Combine(m_strDir, "rej.xml"), l_strSuc As String = IO.Path.Combine(m_strDir, "suc.xml")
        Dim imp As Object = NewHost(m_strEntity, "u" & m_strEntity).IMPORTATION()
        imp.Benef(l_strRej, l_strSuc, 0, 0, 0, 0, File("benef.xml", "<beneficiary_list>" & Benef("SUP1", "FR", "FR1420041010050500013M02606") & "</beneficiary_list>"))
        ' Same switch as the previous test, but with an "a:" namespace prefix, leading spaces and
        ' an original BIC in OrgnlPtyAndAcctId.
        Dim l_strRcd As String = File("rcd.xml", vbLf & "  <a:Document xmlns:a=""urn:iso:std:iso:20022:tech:xsd:acmt.02z.001.01:Report"">" & vbLf &
            "  <a:Assgnmt><a:MsgId>N" & m_strEntity & "</a:MsgId><a:Assgne><a:Pty><a:Id><a:OrgId><a:Othr><a:Id>ACC1</a:Id></a:Othr></a:OrgId></a:Id></a:Pty></a:Assgne></a:Assgnmt>" & vbLf &
            "  <a:Mod><a:Id>MOD1</a:Id><a:OrgnlPtyAndAcctId><a:Acct><a:IBAN>FR1420041010050500013M02606</a:IBAN></a:Acct><a:Agt><a:FinInstnId><a:BICFI>BNPAFRPP</a:BICFI></a:FinInstnId></a:Agt></a:OrgnlPtyAndAcctId>" & vbLf &
            "  <a:UpdtdPtyAndAcctId><a:Pty><a:Nm>SUP1</a:Nm></a:Pty><a:Acct><a:IBAN>FR7630001007941234567890185</a:IBAN></a:Acct><a:Agt><a:FinInstnId><a:BICFI>BDFEFRPP</a:BICFI></a:FinInstnId></a:Agt></a:UpdtdPtyAndAcctId></a:Mod>" & vbLf & "  </a:Document>")
        imp.BenefFromRCD(l_strRej, l_strSuc, l_iMod, l_iRej, l_strRcd)
        Assert.Equal({1, 0}, {l_iMod, l_iRej})
        ' The row written for the switch keeps BNPAFRPP, the BIC before the switch, in ORIBIC.
        Assert.Equal("BNPAFRPP", Sql("SELECT ORIBIC FROM BENEF_ASISR WHERE VPNAME = '" & m_strEntity & "'"))
        ' The same file is read a second time with the same MsgId and the beneficiary already on
        ' its new IBAN.
        imp.BenefFromRCD(l_strRej, l_strSuc, l_iMod, l_iRej, l_strRcd)
        ' The second read modifies nothing and rejects the one entry.
        Assert.Equal({0, 1}, {l_iMod, l_iRej})
        ' The expected text puts Environment.NewLine between item and err, so the reject file's
        ' line breaks follow the platform's newline.
        Assert.Contains("<item m=""IDS_RCD_DEJ_MAJ_TIERS"" r=""1"">" & Environment.NewLine & "<err><![CDATA[SUP1]]></err>", IO.File.ReadAllText(l_strRej))
    End Sub

    ' An entity with a supplier category, its bank, account and profile, and an active series of the given level.
    Private Function SupplierHost(ByVal p_strApLevel As String) As Object
        ' The category and profile id is the entity name without its leading letter: "I0123456"
        ' gives 123456.
        Dim e As String = m_strEntity, idCat As String = e.Substring(1)
        ' "B" & e is the bank entity (TYPE_PARTENAIRE 1) whose code also names the agency. EUR is
        ' inserted only when absent, since the currency table is shared by every test.
        Sql("INSERT INTO ENTITE (VPNAME,TYPE_PARTENAIRE) VALUES ('" & e & "',0),('B" & e & "',1)",
            "INSERT INTO UTILS (VUNAME,VPNAME) VALUES ('u" & e & "','" & e & "')",
            "INSERT INTO SIGN_ENT (VPNAME,NONRESIDENT) VALUES ('" & e & "',0)",
            "INSERT INTO CAT_TRANS_PAY (IDCAT,VPNAME,TYPETRANS,LIBELLE) VALUES (" & idCat & ",'" & e & "',2,'SUPPLIERS')",
            "INSERT INTO PROFIL_PAY (IDPROFIL,VPNAME,TYPETRANS,CODEAGENCE,CATEGORIE,PROFORMNAME) VALUES (" & idCat & ",'" & e & "',2,'B" & e & "'," & idCat & ",'P" & e & "')",
            "INSERT INTO AGENCE (CODEAGENCE,CODEPAYS,IDBIC,LIBBANK) VALUES ('B" & e & "','FR','BNPAFRPP','B" & e & "')",
            "INSERT INTO TYPE_CPTE (NOM_COMPTE,TYPE_TRANSACTION) VALUES ('C" & e & "','2')",
            "INSERT INTO CPTE (VPNAME,COMPTE,CODEAGENCE,DEVISE,COMPTE_ACTIF,NOM_COMPTE,FORMAT_COMPTE) VALUES ('" & e & "','FR7630006000011234567890189','B" & e & "','EUR',1,'C" & e & "',2)",
            "INSERT INTO DEVISE (DEVISE,TYPE_DEVISE) SELECT 'EUR',0 FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM DEVISE WHERE DEVISE = 'EUR')")
        ' This row goes through the "payapp" connection rather than the default one and is keyed
        ' by the profile name "P" & e.
        SqlOn("payapp", "INSERT INTO PROFILE_VALUE VALUES ('','P" & e & "','Vdamount','15')")
        Dim host As Object = NewHost(e, "u" & e)
        ' The series level comes from the caller: "1" for the remittance check, "0" for the batch
        ' test.
        host.AP().APSERIES().CreateSerie(Values("APLABEL", "suppliers", "DATATYPE", "2", "APLEVEL", p_strApLevel, "APSTATUS", "1", "IDCATLST", idCat))
        Return host
    End Function

    <Fact>
    Public Sub ARemittanceCheckReportsEachRemittanceOnceUnderItsLabel()
        Dim e As String = m_strEntity
        Dim host As Object = SupplierHost("1")
        Dim imp As Object = host.IMPORTATION()
        ' Set before the imports, so the beneficiary import and the payment import both run under
        ' these options.
        imp.TypeImp = "M"
        imp.GenRpt = True
        imp.Benef(IO.Path.Combine(m_strDir, "rej.xml"), IO.Path.Combine(m_strDir, "suc.xml"), 0, 0, 0, 0, File("benef.xml", "<beneficiary_list>" & Benef("SUP1", "FR", "FR1420041010050500013M02606") & "</beneficiary_list>"))
        Dim l_strPayments As String = ""
        ' "R&amp;1" is escaped in the XML and reads back as "R&1". Repeating it puts two payments
        ' under one remittance and one under "R2".
        For Each l_strRemittance As String In {"R&amp;1", "R2", "R&amp;1"}
            l_strPayments &= "<payment><general><type>DO</type><transaction_category>SUPPLIERS</transaction_category><reference>INV-1</reference><remittance_reference>" & l_strRemittance & "</remittance_reference></general>" &
                "<parties><orderingcustomer_name>" & e & "</orderingcustomer_name><orderingcustomer_account>FR7630006000011234567890189</orderingcustomer_account><issuingbank_name>B" & e & "</issuingbank_name></parties>" &
                "<transfer><amount>150.25</amount><currency>EUR</currency><execution_date>2030-01-21</execution_date></transfer>" &
                "<payee><identification><identification_code>SUP1</identification_code></identification><payee_account><identifier_type>IBAN</identifier_type><local_account_identifier>FR1420041010050500013M02606</local_account_identifier></payee_account></payee></payment>"
        Next
        Dim l_iNb As Integer
        ' Record type "RM" is used here and "TRN" in the next test; Check is given the same type
        ' as the import.
        Dim idBatch As Integer = imp.RecordFromXmlFile("vdom", "RM", File("pay.xml", "<payment_list origin_application=""ERP"" description=""suppliers"">" & l_strPayments & "</payment_list>"), l_iNb)
        imp.Check("vdom", idBatch, IO.Path.Combine(m_strDir, "crej.xml"), IO.Path.Combine(m_strDir, "csuc.xml"), "RM", IO.Path.Combine(m_strDir, "cxrej.xml"))
        Dim l_oReport As New Xml.XmlDocument()
        l_oReport.Load(IO.Path.Combine(m_strDir, "csuc.xml"))
        ' Two sucrm groups, one per distinct remittance label, though three payments were
        ' imported.
        Assert.Equal(2, l_oReport.SelectNodes("/root/sucrm").Count)
        ' After the reload the attribute gives the unescaped label "R&1", so the report escapes it
        ' once and does not double it.
        Assert.Equal("R&1", l_oReport.SelectSingleNode("/root/sucrm/@r").Value)
        ' Every payment is listed once under its group: two under "R&1" and one under "R2".
        Assert.Equal(3, l_oReport.SelectNodes("/root/sucrm/suc").Count)
    End Sub

    <Fact>
    Public Sub ImportedPaymentsMakeABatchThatTheCheckPutsInTheBatchList()
        Dim e As String = m_strEntity
        Dim host As Object = SupplierHost("0")
        Dim imp As Object = host.IMPORTATION()
        imp.TypeImp = "M"
        imp.Benef(IO.Path.Combine(m_strDir, "rej.xml"), IO.Path.Combine(m_strDir, "suc.xml"), 0, 0, 0, 0, File("benef.xml", "<beneficiary_list>" & Benef("SUP1", "FR", "FR1420041010050500013M02606") & "</beneficiary_list>"))

        Dim l_iNb As Integer
        Dim idBatch As Integer = imp.RecordFromXmlFile("vdom", "TRN", File("pay.xml", "<payment_list origin_application=""ERP"" description=""suppliers""><payment>" &
            "<general><type>DO</type><transaction_category>SUPPLIERS</transaction_category><reference>INV-1</reference></general>" &
            "<parties><orderingcustomer_name>" & e & "</orderingcustomer_name><orderingcustomer_account>FR7630006000011234567890189</orderingcustomer_account><issuingbank_name>B" & e & "</issuingbank_name></parties>" &
            "<transfer><amount>150.25</amount><currency>EUR</currency><execution_date>2030-01-21</execution_date></transfer>" &
            "<payee><identification><identification_code>SUP1</identification_code></identification><payee_account><identifier_type>IBAN</identifier_type><local_account_identifier>FR1420041010050500013M02606</local_account_identifier></payee_account></payee>" &
            "</payment></payment_list>"), l_iNb)
        ' The count of recorded payments comes back through l_iNb.
        Assert.Equal(1, l_iNb)
        Assert.True(imp.Check("vdom", idBatch, IO.Path.Combine(m_strDir, "crej.xml"), IO.Path.Combine(m_strDir, "csuc.xml"), "TRN", IO.Path.Combine(m_strDir, "cxrej.xml")))
        ' The batch list shows the origin_application and description attributes of the payment
        ' list as app_ori and desc.
        Assert.Contains("<idbatch>" & idBatch & "</idbatch><app_ori><![CDATA[ERP]]></app_ori><desc><![CDATA[suppliers]]></desc>", host.BATCH().HstList("1", "10", "2", ""))
        ' A list with no idfile attribute, whose description names one, makes a batch without IDFILE.
        IO.File.WriteAllText(IO.Path.Combine(m_strDir, "pay2.xml"), IO.File.ReadAllText(IO.Path.Combine(m_strDir, "pay.xml")).Replace("""suppliers""", """suppliers, idfile to follow"""))
        idBatch = imp.RecordFromXmlFile("vdom", "TRN", IO.Path.Combine(m_strDir, "pay2.xml"), l_iNb)
        ' COALESCE turns a NULL IDFILE into "none" so the assertion can compare text.
        Assert.Equal("none", Sql("SELECT COALESCE(IDFILE,'none') FROM PAYBATCH WHERE IDBATCH=" & idBatch))
    End Sub

    <Fact>
    Public Sub ImportedDebitOperationsAreCheckedIntoOrderPaymentsAndAnUnknownOrderingPartyIsRejected()
        Dim e As String = m_strEntity, idCat As String = e.Substring(1)
        ' The import leaves the payer empty, so the ordering party's central payer (NAME_CP), its
        ' SIGN_ENT row and the owner of the debit category are empty names too.
        Sql("INSERT INTO ENTITE (VPNAME,TYPE_PARTENAIRE,NAME_CP) VALUES ('" & e & "',0,'')",
            "INSERT INTO SIGN_ENT (VPNAME,NONRESIDENT) SELECT VPNAME,0 FROM (SELECT '" & e & "' AS VPNAME UNION SELECT '') S WHERE NOT EXISTS (SELECT 1 FROM SIGN_ENT WHERE SIGN_ENT.VPNAME = S.VPNAME)",
            "INSERT INTO CAT_TRANS_PAY (IDCAT,VPNAME,TYPETRANS,RESCP,LIBELLE) VALUES (" & idCat & ",'',7,0,'D" & e & "')",
            "INSERT INTO ORDERPAYACCESS (IDCAT,VPNAME) VALUES (" & idCat & ",'" & e & "')",
            "INSERT INTO OPT_IMPORT2 (VPNAME,IDCAT,MAJAUTBENEF) VALUES ('" & e & "'," & idCat & ",1)",
            "INSERT INTO AP (APLEVEL,STATUS,APTYPE,DATATYPE,VPNAME) VALUES (0,1,0,7,'" & e & "')",
            "INSERT INTO AP_CAT (IDAP,IDCAT) VALUES (LAST_INSERT_ID()," & idCat & ")",
            "INSERT INTO AGENCE (CODEAGENCE,CODEPAYS,IDBIC,LIBBANK) VALUES ('B" & e & "','FR','BNPAFRPP','B" & e & "')",
            "INSERT INTO TYPE_CPTE (NOM_COMPTE,TYPE_TRANSACTION,CATEGORIE_COMPTE) VALUES ('C" & e & "',2,2)",
            "INSERT INTO CPTE (VPNAME,COMPTE,CODEAGENCE,DEVISE,COMPTE_ACTIF,NOM_COMPTE,AS_TRANSITION_CPTE) VALUES ('" & e & "','A" & e & "','B" & e & "','EUR',1,'C" & e & "',1)",
            "INSERT INTO DEVISE (DEVISE,TYPE_DEVISE) SELECT 'EUR',0 FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM DEVISE WHERE DEVISE = 'EUR')")
        Dim imp As Object = NewHost(e, "u" & e).IMPORTATION()
        imp.TypeImp = "M"
        imp.GenRpt = True
        ' {0} is the only placeholder and takes the ordering customer's name; the category is the
        ' debit category "D" & e.
        Dim l_strOp As String = "<payment><general><type>OP</type><transaction_category>D" & e & "</transaction_category><reference>OP-1</reference></general>" &
            "<parties><orderingcustomer_name>{0}</orderingcustomer_name><orderingcustomer_account>A" & e & "</orderingcustomer_account></parties>" &
            "<transfer><amount>80.5</amount><currency>EUR</currency><execution_date>2030-01-21</execution_date></transfer>" &
            "<payee><identification><identification_code>SUP1</identification_code></identification></payee></payment>"
        Dim l_iNb As Integer
        ' The first operation names the real entity and the second names "NOBODY", an entity with
        ' no row.
        Dim idBatch As Integer = imp.RecordFromXmlFile("op", "TRN", File("op.xml", "<payment_list origin_application=""ERP"" description=""debits"">" &
            String.Format(l_strOp, e) & String.Format(l_strOp, "NOBODY") & "</payment_list>"), l_iNb)
        ' Both operations are recorded; the rejection comes only at the check.
        Assert.Equal(2, l_iNb)
        ' Check returns False because one of the two operations is refused.
        Assert.False(imp.Check("op", idBatch, IO.Path.Combine(m_strDir, "orej.xml"), IO.Path.Combine(m_strDir, "osuc.xml"), "TRN", IO.Path.Combine(m_strDir, "oxrej.xml")))
        ' Only the valid operation reaches ORDERPAYDATA, so GROUP_CONCAT gives a single amount,
        ' stored with five decimals.
        Assert.Equal("80.50000", Sql("SELECT GROUP_CONCAT(AMOUNT) FROM ORDERPAYDATA WHERE IDBATCH = " & idBatch))
        ' The reject report carries the message for an ordering party that is not a payer, on the
        ' item with r="2".
        Assert.Contains("<item m=""IDS_PAYEUR_NOT_DONORDRE"" r=""2""", IO.File.ReadAllText(IO.Path.Combine(m_strDir, "orej.xml")))
    End Sub

End Class
