' Jobs of THIRDPARTY (BENEFICIARY), ORDERPAY, CHANGE and CRM (CONSTITUTE) reached through PAYMENT.PAYMENT
' as the host does. Rows that other parts create (beneficiaries, users, categories, transfers) are
' written here with plain SQL.
' Makes remittances, so it is not run beside MandatHistoryTests (see there).
<Collection("Remittances")>
Public Class OrderPayChangeTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test writes its rows under
    ''' its own entity name, "K" followed by the last seven digits of the tick count (ticks ending
    ''' 0001234 give "K0001234"). Most queries and asserts filter on that name so that rows left by
    ''' earlier runs in the shared database are not counted.
    ''' </summary>
    Private ReadOnly m_strEntity As String = "K" & (DateTime.Now.Ticks Mod 10000000).ToString("0000000")

    ''' <summary>
    ''' Encodes text as Base64 of its UTF-8 bytes. This is the form the NB_REF_RQ values passed here
    ''' take, and the request a list hands back is read the same way at 250-251.
    ''' </summary>
    Private Shared Function B64(ByVal p_strText As String) As String
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(p_strText))
    End Function

    ''' <summary>
    ''' Access is granted through a request that selects every beneficiary, minus a removed one.
    ''' Creation options are stored per central payer name ("CP" plus the entity). User access reads
    ''' its own request. Label and exclusion lists read the same rows.
    ''' </summary>
    <Fact>
    Public Sub BeneficiaryAccessCreationOptionsAndListsFollowTheSettings()
        Dim e As String = m_strEntity
        ' BEN1 and BEN2 differ in country and SOURCE. Only BEN2's label "Alps" is blacklisted, so
        ' of the two labels starting with "Al", only "Alpha" should remain at 33.
        Sql("INSERT INTO BENEF (VPNAME,BENEF_NAME,BENEF_LABEL,BENEF_RIB,BENEF_BANK_COUNTRY,SOURCE) VALUES ('" & e & "','BEN1','Alpha','FR76300010079412345678901','FR',0),('" & e & "','BEN2','Alps','DE89370400440532013000','DE',1)",
            "INSERT INTO UTILS (VPNAME,VUNAME,NOM_UTIL,PRENOM_UTIL) VALUES ('" & e & "','jdoe','Doe','John')",
            "INSERT INTO AFBLACKLISTBENEF (VPNAME,BENEF_RAISOC) VALUES ('" & e & "','Alps')")
        ' The host and its children are late-bound Objects, so every job call below is resolved at
        ' run time by name.
        Dim benef As Object = NewHost(m_strEntity).THIRDPARTY()
        ' ALL grants every beneficiary of the request but those the selection removes.
        benef.SetBenefAccess("CP" & e, Values("NB_REF_ALL", "ALL", "NB_REF_RQ", B64("SELECT BENEF_NAME FROM BENEF WHERE VPNAME='" & e & "'"), "NB_REF_RMV", "x&BEN2=BEN2"))
        ' These two options come back in the list at 28 inside an <opt> element, under the tag
        ' names the job writes.
        benef.SetCreaBenefOption("CP" & e, Values("ACTIF", "1", "ACCESS", "0"))
        Dim lst As String = benef.LstBenefAccess("CP" & e, "1", "10")
        ' Attribute a="1" marks the beneficiary the request granted, and a="0" marks the one taken
        ' back by NB_REF_RMV.
        Assert.Contains("<row a=""1""><id>42454E31</id>", lst)
        Assert.Contains("<row a=""0""><id>42454E32</id>", lst)
        Assert.Contains("<opt><actif>1</actif><acccess>0</acccess></opt>", lst)

        ' Unlike SetBenefAccess, the user access takes no central payer name, and the request
        ' selects the entity's users.
        benef.SetBenefUsrAccess(Values("NB_REF_ALL", "ALL", "NB_REF_RQ", B64("SELECT VUNAME FROM UTILS WHERE VPNAME='" & e & "'")))
        ' The description joins the user's login, surname and first name as "VUNAME - NOM PRENOM".
        Assert.Contains("<row a=""1""><id>6A646F65</id><desc><![CDATA[jdoe - Doe John]]></desc>", benef.LstUsrCreaBenef("1", "10"))
        ' A blacklisted label is left out of the label list.
        Assert.Contains("<numelmnt>1</numelmnt>", benef.LstElmntBenef("BENEF_LABEL", "Al", "1", "10"))
        ' The third argument is a SQL fragment appended to the job's own WHERE. Here it keeps only
        ' SOURCE = 1, which is BEN2 alone.
        Assert.Contains("<id>BEN2</id>", benef.LstBenefExclu("1", "10", " AND BENEF.SOURCE = 1"))
    End Sub

    ''' <summary>A category of the entity (id one above the highest); returns its id.</summary>
    Private Function NewCat(ByVal p_strLabel As String, ByVal p_iType As Integer) As String
        ' The new IDCAT is one above the highest id across all entities, and 1 on an empty table.
        ' The second statement reads the id back, since Sql returns the first column of the last
        ' query's first row.
        Return Sql("INSERT INTO CAT_TRANS_PAY (IDCAT,VPNAME,LIBELLE,TYPETRANS,RESCP,GENERIC) SELECT COALESCE(MAX(IDCAT),0)+1,'" & m_strEntity & "','" & p_strLabel & "'," & p_iType & ",0,0 FROM CAT_TRANS_PAY",
                   "SELECT IDCAT FROM CAT_TRANS_PAY WHERE VPNAME='" & m_strEntity & "' AND LIBELLE='" & p_strLabel & "'")
    End Function

    ''' <summary>
    ''' Default rules map a category of payment orders, for an applicant and currency, to a
    ''' corresponding transfer category. A rule can only be deleted once no applicant has access to
    ''' its category.
    ''' </summary>
    <Fact>
    Public Sub DefaultRulesAndCategoryAccessOfPaymentOrders()
        ' The subsidiary row inserted at 48 names this entity in NAME_CP, which is what makes it
        ' appear among the applicants at 50.
        Dim e As String = m_strEntity, sub1 As String = "S" & e
        Dim idCat As String = NewCat("OPCAT", 7)
        Dim idCat2 As String = NewCat("VIRCAT", 2)
        Sql("INSERT INTO ENTITE (VPNAME,NOM,NAME_CP) VALUES ('" & sub1 & "','Subsidiary','" & e & "')")
        Dim op As Object = NewHost(m_strEntity).ORDERPAY()
        Assert.Contains("<n><![CDATA[" & sub1 & "]]></n>", op.LstApplicant("1", "10"))
        ' Both categories belong to the entity, yet only the type-2 one is expected in LstCat,
        ' with its type in <t>.
        Assert.Equal("<cat><row><id>" & idCat2 & "</id><desc><![CDATA[VIRCAT]]></desc><t>2</t></row></cat>", op.LstCat())

        ' A currency value of "EUR;USD" yields one rule per currency, hence the count of 2 at 55.
        op.CreaDefRule(Values("libcat", "OPCAT", "applicant", sub1, "currency", "EUR;USD", "cattrans", idCat), "1")
        Dim lst As String = op.LstDefCatRule("OPCAT", "1", "1", "10")
        Assert.Contains("<numelmnt>2</numelmnt>", lst)
        ' The lowest IDDEF is the first rule created. The row at 58 shows it carries EUR.
        Dim idDef As String = Sql("SELECT MIN(IDDEF) FROM ORDERPAYDEF WHERE IDCAT=" & idCat)
        ' Keys passed to MdfValDefRule are column names followed by a type mark, "(i)" here and
        ' "(s)" at 84. The call returns True when the change is made.
        Assert.True(op.MdfValDefRule(Values("IDCATCORRESP (i)", idCat2), CLng(idDef)))
        Assert.Contains("<row id=""" & idDef & """><idcat>" & idCat & "</idcat><app><![CDATA[" & sub1 & "]]></app><cur>EUR</cur><pbp></pbp><idcatcorresp id=""" & idCat2 & """><![CDATA[VIRCAT]]>", op.LstDefCatRule("OPCAT", "1", "1", "10"))

        ' For category access, NB_REF_RQ carries the Base64 of the category id itself rather than
        ' of a SELECT.
        op.SetCatAccess(sub1, Values("NB_REF_ALL", "ALL", "NB_REF_RQ", B64(idCat)))
        Assert.Contains("<row a=""1""><id>" & idCat & "</id>", op.LstCatAccess(sub1, "1", "10"))
        ' A host opened as the subsidiary now finds the category in its CATEGTRANS select page.
        Assert.Contains("<item id=""" & idCat & """><label><![CDATA[OPCAT]]></label></item>", NewHost(sub1).ORDERPAY().GetSelectPage(Values("TYPE", "CATEGTRANS", "WORD", "op")))
        ' The rules of an applicant that has access to the category are kept.
        op.DelDefRule(Values("libcat", "OPCAT", "trule", "1", "NB_REF", "x&" & idDef & "=" & idDef))
        ' The rule survives the first delete because ORDERPAYACCESS still grants sub1 the
        ' category. Removing those rows at 66 lets the same delete at 67 succeed.
        Assert.Equal("2", Sql("SELECT COUNT(*) FROM ORDERPAYDEF WHERE IDCAT=" & idCat))
        Sql("DELETE FROM ORDERPAYACCESS WHERE VPNAME='" & sub1 & "'")
        op.DelDefRule(Values("libcat", "OPCAT", "trule", "1", "NB_REF", "x&" & idDef & "=" & idDef))
        Assert.Equal("1", Sql("SELECT COUNT(*) FROM ORDERPAYDEF WHERE IDCAT=" & idCat))
    End Sub

    ''' <summary>
    ''' LONE belongs to no group and GRPD is listed in group 1. The central payer's payee search
    ''' must count both.
    ''' </summary>
    <Fact>
    Public Sub PayeeSearchOfTheCentralPayerCountsLoneAndGroupedBeneficiaries()
        Dim e As String = m_strEntity
        Sql("INSERT INTO BENEF (VPNAME,BENEF_NAME,BENEF_LABEL,BENEF_RIB,VALIDTIERS,TYPE) VALUES ('" & e & "','LONE','L','R1',1,1),('" & e & "','GRPD','G','R2',1,1)",
            "INSERT INTO GRP_BENEF (IDGRP,VPNAME) VALUES (1,'" & e & "')", "INSERT INTO GRP_BENEF_LIST (IDGRP,BENEF_NAME,VPNAME) VALUES (1,'GRPD','" & e & "')")
        Dim central As Object = NewHost(e)
        ' CPType = 1 makes this host act as the central payer, which is what the search and the
        ' later order flow depend on.
        central.CPType = 1
        Assert.Contains("<numelmnt>2</numelmnt>", central.ORDERPAY().GetSelectPage(Values("TYPE", "PAYE", "benef", "NAME")))
    End Sub

    <Fact>
    Public Sub MdfValDefRuleChangesEveryKeyGiven()
        ' An INSERT leaves no open recordset, so Sql returns LAST_INSERT_ID(), the new IDDEF.
        Dim idDef As String = Sql("INSERT INTO ORDERPAYDEF (CURRENCY) VALUES ('EUR')")
        Assert.True(NewHost(m_strEntity).ORDERPAY().MdfValDefRule(Values("CURRENCY (s)", "USD", "IDCATCORRESP (i)", "2"), CLng(idDef)))
        ' CONCAT_WS puts both changed columns into one string, so a single Equal checks both keys.
        Assert.Equal("USD 2", Sql("SELECT CONCAT_WS(' ',CURRENCY,IDCATCORRESP) FROM ORDERPAYDEF WHERE IDDEF=" & idDef))
    End Sub

    ''' <summary>
    ''' Writes a page layout to one fixed temp file and returns its path. Every call rewrites the
    ''' same content. The key field IDTRSVIR is filled from input IDTRS. Six fields with v="0" and
    ''' no input are set by the job itself; 106 checks STATUS, VIR_TYPE and VUNAME among them.
    ''' </summary>
    Private Shared Function PageFile() As String
        Dim l_strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "orderpay-page.xml")
        Dim l_sb As New Text.StringBuilder("<page><tab><fields><f v=""0"" rpt=""0"" pk=""1""><db input=""IDTRS"" type=""INTEGER"" rpt="""">IDTRSVIR</db></f>")
        ' Each entry is "COLUMN:TYPE". For example, "STATUS:INTEGER" becomes <db input=""
        ' type="INTEGER">STATUS</db>.
        For Each l_strField As String In {"DATE_TIME_CREAT:DATE", "RANDOM:INTEGER", "STATUS:INTEGER", "VPNAME:STRING", "VUNAME:STRING", "VIR_TYPE:INTEGER"}
            l_sb.Append("<f v=""0"" rpt=""0"" pk=""0""><db input="""" type=""" & l_strField.Split(":"c)(1) & """ rpt="""">" & l_strField.Split(":"c)(0) & "</db></f>")
        Next
        ' Each entry is "COLUMN:INPUT:TYPE". "CURRENCY_AMOUNT:CURRENCY:STRING" stores the request
        ' key CURRENCY in column CURRENCY_AMOUNT, which 114 reads back.
        For Each l_strField As String In {"ACCT_FROM:OBX_ACCOUNT:STRING", "AMOUNT:AMOUNT:AMOUNT", "CURRENCY_AMOUNT:CURRENCY:STRING", "OP_DATE:OP_DATE:DATE", "IDCAT:CATEGTRANS:INTEGER", "IDBATCH:IDBATCH:INTEGER", "DONORDRE:DONORDRE:STRING", "REFERENCE:REFERENCE:STRING"}
            Dim l_arr() As String = l_strField.Split(":"c)
            l_sb.Append("<f v=""1"" rpt=""0"" pk=""0""><db input=""" & l_arr(1) & """ type=""" & l_arr(2) & """ rpt="""">" & l_arr(0) & "</db></f>")
        Next
        IO.File.WriteAllText(l_strFile, l_sb.Append("</fields></tab></page>").ToString())
        Return l_strFile
    End Function

    <Fact>
    Public Sub PaymentOrderIsCreatedDisplayedAndModified()
        Dim op As Object = NewHost(m_strEntity).ORDERPAY(), idCat As String = NewCat("OPCAT", 7)
        ' An empty NBFACTURE gives the order no invoice lines.
        Dim rpt As String = op.CreateOrderPay(Values("OBX_ACCOUNT", "ACC1", "AMOUNT", "125.50", "CURRENCY", "EUR", "OP_DATE", "03/03/2027", "CATEGTRANS", idCat, "REFERENCE", "OP-1", "NBFACTURE", ""), PageFile())
        ' The order is looked up by the values the job must have written: status 1, type 7, the
        ' host's user "tester", and the date stored as 2027-03-03.
        Dim id As String = Sql("SELECT IDTRSVIR FROM ORDERPAYDATA WHERE VPNAME='" & m_strEntity & "' AND STATUS=1 AND VIR_TYPE=7 AND VUNAME='tester' AND ACCT_FROM='ACC1' AND AMOUNT=125.5 AND OP_DATE='2027-03-03'")
        Assert.Contains("<item i=""IDTRS""><![CDATA[" & id & "]]></item>", rpt)
        ' The display turns the stored date back into the text form it was given, and adds the
        ' category label from CAT_TRANS_PAY.
        Dim view As String = op.DisplayOrderPay(id, PageFile())
        Assert.Contains("<item name=""REFERENCE""><![CDATA[OP-1]]></item>", view)
        Assert.Contains("<item name=""OP_DATE""><![CDATA[03/03/2027]]></item>", view)
        Assert.Contains("<item name=""CATEGTRANS_LABEL""><![CDATA[OPCAT]]></item>", view)

        op.MdfOrderPay(Values("IDTRS", id, "CATEGTRANS", idCat, "OBX_ACCOUNT", "ACC1", "AMOUNT", "99", "CURRENCY", "USD", "OP_DATE", "04/04/2027", "REFERENCE", "OP-2", "NBFACTURE", "1", "DATEFACT_1", "02/02/2027", "MONTANTPAYE_1", "99", "REFINTERNE_1", "INV1"), PageFile())
        Assert.Equal("OP-2 USD 2027-04-04", Sql("SELECT CONCAT(REFERENCE,' ',CURRENCY_AMOUNT,' ',DATE(OP_DATE)) FROM ORDERPAYDATA WHERE IDTRSVIR=" & id))
        Assert.Equal("INV1", Sql("SELECT REFINTERNE FROM ORDERPAYFACT WHERE IDTRSVIR=" & id & " AND NUMLIGFACT=1"))
        ' Two status-1 rows exist: one written at creation and one at modification.
        Assert.Equal("2", Sql("SELECT COUNT(*) FROM ORDERPAYSTATUS WHERE IDTRSVIR=" & id & " AND STATUS=1"))
    End Sub

    <Fact>
    Public Sub PaymentOrderIsCreatedAndModifiedWithTheKeyFieldListedLast()
        ' pk holds the exact text that PageFile writes for the key field, so Replace can find it
        ' and remove it.
        Dim pk As String = "<f v=""0"" rpt=""0"" pk=""1""><db input=""IDTRS"" type=""INTEGER"" rpt="""">IDTRSVIR</db></f>", page As String = IO.Path.GetTempFileName()
        ' Moves the key field from first place to just before </fields>. Creation and modification
        ' must then work with the key read last.
        IO.File.WriteAllText(page, IO.File.ReadAllText(PageFile()).Replace(pk, "").Replace("</fields>", pk & "</fields>"))
        Dim op As Object = NewHost(m_strEntity).ORDERPAY(), idCat As String = NewCat("OPCAT", 7)
        Dim rpt As String = op.CreateOrderPay(Values("OBX_ACCOUNT", "ACC1", "AMOUNT", "7", "CURRENCY", "EUR", "OP_DATE", "03/03/2027", "CATEGTRANS", idCat, "REFERENCE", "OP-1", "NBFACTURE", ""), page)
        ' 16 is the length of IDTRS"><![CDATA[. The id runs up to the next "]", so <item
        ' i="IDTRS"><![CDATA[42]]> yields "42".
        Dim id As String = rpt.Substring(rpt.IndexOf("IDTRS""><![CDATA[") + 16).Split("]"c)(0)
        op.MdfOrderPay(Values("IDTRS", id, "CATEGTRANS", idCat, "OBX_ACCOUNT", "ACC1", "AMOUNT", "8", "CURRENCY", "EUR", "OP_DATE", "03/03/2027", "REFERENCE", "OP-2", "NBFACTURE", ""), page)
        ' AMOUNT reads back with five decimals, "8.00000", as the column stores it.
        Assert.Equal("OP-2 8.00000", Sql("SELECT CONCAT_WS(' ',REFERENCE,AMOUNT) FROM ORDERPAYDATA WHERE IDTRSVIR=" & id))
    End Sub

    ''' <summary>
    ''' Creates an order of 10 on account "A" plus the entity, the account that 243 registers, and
    ''' returns its id from the report as at 125. Batch and applicant default to empty values.
    ''' </summary>
    Private Function NewOrder(ByVal p_oOrderPay As Object, ByVal p_strCur As String, ByVal p_strCat As String, Optional ByVal p_strBatch As String = "", Optional ByVal p_strApplicant As String = "") As String
        Dim rpt As String = p_oOrderPay.CreateOrderPay(Values("OBX_ACCOUNT", "A" & m_strEntity, "AMOUNT", "10", "CURRENCY", p_strCur, "OP_DATE", "03/03/2027", "CATEGTRANS", p_strCat, "IDBATCH", p_strBatch, "DONORDRE", p_strApplicant, "REFERENCE", "OP", "NBFACTURE", ""), PageFile())
        Return rpt.Substring(rpt.IndexOf("IDTRS""><![CDATA[") + 16).Split("]"c)(0)
    End Function

    ''' <summary>
    ''' A subsidiary's orders pass to the central payer: made available (14), taken by the central
    ''' payer (15), then translated. A matching rule turns an order into a transfer (16) and an
    ''' unmatched one gets 17. The central payer's own manual orders are then batched under its
    ''' automatic process.
    ''' </summary>
    <Fact>
    Public Sub SubsidiaryOrdersReachTheCentralPayerAndBecomeTransfers()
        ' idBatch is used both as IDBATCH and as IDAP, so AP_EXEC and AP_CAT tie the batch to a
        ' process that covers OPCAT.
        Dim cp As String = m_strEntity, sub1 As String = "S" & m_strEntity, idBatch As String = (DateTime.Now.Ticks Mod 100000000).ToString()
        Dim idCatOp As String = NewCat("OPCAT", 7), idCatVir As String = NewCat("VIRCAT", 2)
        Sql("INSERT INTO ENTITE (VPNAME,NOM,NAME_CP,IS_CP) VALUES ('" & sub1 & "','Subsidiary','" & cp & "',0),('" & cp & "','Central','" & cp & "',1)",
            "INSERT INTO AP_EXEC (IDBATCH,IDAP,STATUS) VALUES (" & idBatch & "," & idBatch & ",1)",
            "INSERT INTO AP_CAT (IDAP,IDCAT) VALUES (" & idBatch & "," & idCatOp & ")")
        Dim central As Object = NewHost(m_strEntity)
        central.CPType = 1
        ' The only rule maps OPCAT for sub1 in EUR to VIRCAT. The USD order therefore has no rule.
        central.ORDERPAY().CreaDefRule(Values("libcat", "OPCAT", "applicant", sub1, "currency", "EUR", "cattrans", idCatVir), "1")
        Dim subsidiary As Object = NewHost(sub1).ORDERPAY()
        Dim idEur As String = NewOrder(subsidiary, "EUR", idCatOp, idBatch, sub1), idUsd As String = NewOrder(subsidiary, "USD", idCatOp, idBatch, sub1)

        ' Both orders of the batch move to status 14, as checked at 149.
        subsidiary.AvailableOpForCp(CLng(idBatch), "")
        Assert.Equal("14 14", Sql("SELECT GROUP_CONCAT(STATUS SEPARATOR ' ') FROM ORDERPAYDATA WHERE IDTRSVIR IN (" & idEur & "," & idUsd & ")"))
        ' Taking them on stamps IDBATCHOPCP with the batch id and moves them to 15.
        central.ORDERPAY().GetOpFromFiToCp(CLng(idBatch), "")
        Assert.Equal("2", Sql("SELECT COUNT(*) FROM ORDERPAYDATA WHERE STATUS=15 AND IDBATCHOPCP=" & idBatch))
        ' Only the order that a rule of its category matches becomes a transfer of the rule's category.
        central.ORDERPAY().TranslatOpToVir(CLng(idBatch), "", 0S)
        Assert.Equal("17", Sql("SELECT STATUS FROM ORDERPAYDATA WHERE IDTRSVIR=" & idUsd))
        Dim idBatchVir As String = Sql("SELECT IDBATCHVIRCP FROM ORDERPAYDATA WHERE STATUS=16 AND IDTRSVIR=" & idEur)
        ' The transfer row in VIR_TMP belongs to the central payer, takes VIR_TYPE 2 and IDCAT
        ' from VIRCAT, and keeps the order's amount.
        Assert.Equal(cp & " 2 12 " & idCatVir & " 10.00000", Sql("SELECT CONCAT_WS(' ',VPNAME,VIR_TYPE,STATUS,IDCAT,AMOUNT) FROM VIR_TMP WHERE IDTRSOP=" & idEur & " AND IDBATCH=" & idBatchVir))

        ' The central payer's own orders are put in a batch of its automatic process.
        Sql("INSERT INTO AP (IDAP,VPNAME,APLEVEL,STATUS,APTYPE,CP,DATATYPE,LABEL) VALUES (" & idBatch & ",'" & cp & "',0,1,0,1,7,'cp')")
        ' Neither order has a batch. Only the central payer's own order is expected to be batched
        ' at 164.
        Dim idOwn As String = NewOrder(central.ORDERPAY(), "EUR", idCatOp), idSub As String = NewOrder(subsidiary, "EUR", idCatOp)
        central.ORDERPAY().AvailOpManuCp(cp, "cpuser")
        ' An order of the subsidiary in the same category stays out of the batch.
        Assert.Equal("", Sql("SELECT IDBATCH FROM ORDERPAYDATA WHERE IDTRSVIR=" & idSub))
        Dim idBatchOwn As String = Sql("SELECT IDBATCH FROM ORDERPAYDATA WHERE IDTRSVIR=" & idOwn)
        ' The manual batch is recorded in PAYBATCH under the marker file name and the user passed
        ' to AvailOpManuCp.
        Assert.Equal("$AVAILOPMANUCP$ cpuser", Sql("SELECT CONCAT_WS(' ',FILENAME,VUNAME) FROM PAYBATCH WHERE IDBATCH=" & idBatchOwn))
        Assert.Equal(idBatch, Sql("SELECT IDAP FROM AP_EXEC WHERE IDBATCH=" & idBatchOwn))
    End Sub

    ''' <summary>
    ''' p_strBatch and p_strFlags are inserted as raw SQL, so their default is the literal NULL and
    ''' a flags string must carry its own quotes, as in "'YYYYYN'". The SELECT returns the new
    ''' IDTRSVIR.
    ''' </summary>
    Private Function NewTransfer(ByVal p_iStatus As Integer, Optional ByVal p_strBatch As String = "NULL", Optional ByVal p_strFlags As String = "NULL") As String
        Return Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,IDBATCH,AMOUNT,CURRENCY_AMOUNT,REFERENCE,OP_DATE,ACCT_FROM,IDCAT,BANKEMET,MODIFIABLE_FLAGS) VALUES ('" & m_strEntity & "',1," & p_iStatus & "," & p_strBatch & ",10,'EUR','R','2027-03-03','ACC1',1,'B" & m_strEntity & "'," & p_strFlags & ")",
                   "SELECT LAST_INSERT_ID()")
    End Function

    Private Shared Function Transfer(ByVal p_strId As String) As String
        ' CONCAT_WS skips NULLs, so a transfer with no MOTIF reads "1 ACC1 2027-03-03" with no
        ' trailing space.
        Return Sql("SELECT CONCAT_WS(' ',STATUS,ACCT_FROM,DATE(OP_DATE),MOTIF) FROM VIR WHERE IDTRSVIR=" & p_strId)
    End Function

    <Fact>
    Public Sub TransfersAreCancelledAndModified()
        Dim change As Object = NewHost(m_strEntity).CHANGE()
        ' All three start on 2027-03-03 and ACC1. id2 differs only by its flags, and id3 only by
        ' status 8.
        Dim id1 As String = NewTransfer(1), id2 As String = NewTransfer(1, , "'YYYYYN'"), id3 As String = NewTransfer(8)
        Dim nb As Long = 0
        ' newdate "2" with nd2 "3" moves each date by three days, so 2027-03-03 becomes
        ' 2027-03-06. OBX_ACCOUNT with oldcpte "0" sets the new account. The count parameter nb is
        ' shared with later calls.
        change.MdfMasse(Values("NB_REF", "x&" & id1 & "=" & id1 & "&" & id2 & "=" & id2, "NB_REF_RMV", "", "NB_REF_ALL", "", "NB_REF_RQ", "", "IDBATCH", "0",
                               "olddate", "0", "newdate", "2", "nd2", "3", "oldcpte", "0", "OBX_ACCOUNT", "ACC2", "bankemet", ""), "1", False, nb, False)
        ' The account of a transfer whose flags forbid it stays; the dates of both move.
        Assert.Equal("1 ACC2 2027-03-06", Transfer(id1))
        Assert.Equal("1 ACC1 2027-03-06", Transfer(id2))

        ' The motif of a transfer in status 8 stays.
        Assert.True(change.MdfValTrn(Values("MOTIF (s)", "motif"), CLng(id1)))
        ' The job returns True even for id3, whose motif is left unchanged, as 193 shows.
        Assert.True(change.MdfValTrn(Values("MOTIF (s)", "motif"), CLng(id3)))
        Assert.Equal("1 ACC2 2027-03-06 motif", Transfer(id1))
        Assert.Equal("8 ACC1 2027-03-03", Transfer(id3))
        ' The motif change on id1 is recorded in STATUS_VIR with cause 2.
        Assert.Equal("2", Sql("SELECT IDCAUSE FROM STATUS_VIR WHERE IDTRSVIR=" & id1))

        Dim annul As String = change.AnnulTrn(Values("NB_REF", "x&" & id1 & "=" & id1 & "&" & id3 & "=" & id3, "NB_REF_RMV", "", "NB_REF_ALL", "", "NB_REF_RQ", "", "IDBATCH", "0", "ANNUL", ""), "1", False, nb, False)
        ' nb counts only id1, the transfer actually cancelled, though id3 was selected as well.
        Assert.Equal(1L, nb)
        Assert.Contains("<id>" & id1 & "</id>", annul)
        Assert.Equal("13", Sql("SELECT STATUS FROM VIR WHERE IDTRSVIR=" & id1))
        Assert.Equal("13", Sql("SELECT STATUS FROM STATUS_VIR WHERE STATUS=13 AND IDTRSVIR=" & id1))

        ' A remittance's transfers (status 6) of a batch take the new date and motif.
        Dim idBatch As String = (DateTime.Now.Ticks Mod 100000000).ToString()
        Dim id4 As String = NewTransfer(6, idBatch)
        ' newdaterm "1" sets the date given in nd1rm. The motif is applied at the same time.
        change.MdfMasseRm(Values("olddaterm", "0", "newdaterm", "1", "nd1rm", "05/05/2027", "activemotifrm", "0", "newmotifrm", "rm motif"), CLng(idBatch), nb)
        Assert.Equal("6 ACC1 2027-05-05 rm motif", Transfer(id4))
        ' Moved on by a day: Thursday the 6th.
        change.MdfMasseRm(Values("olddaterm", "0", "newdaterm", "2", "nd2rm", "1", "activemotifrm", "0", "newmotifrm", ""), CLng(idBatch), nb)
        Assert.Equal("6 ACC1 2027-05-06 rm motif", Transfer(id4))

        ' Cancelling the whole batch cancels the transfers not yet in a remittance and marks the batch.
        Dim id5 As String = NewTransfer(1, idBatch)
        ' With no NB_REF but an IDBATCH and ANNUL "OK", the cancel targets the whole batch.
        annul = change.AnnulTrn(Values("NB_REF", "", "NB_REF_RMV", "", "NB_REF_ALL", "", "NB_REF_RQ", "", "IDBATCH", idBatch, "ANNUL", "OK"), "1", False, nb, False)
        ' Ordered by descending id, the newer id5 comes first. It is cancelled (13), while id4,
        ' already in a remittance, keeps status 6.
        Assert.Equal("13 6", Sql("SELECT GROUP_CONCAT(STATUS ORDER BY IDTRSVIR DESC SEPARATOR ' ') FROM VIR WHERE IDTRSVIR IN (" & id4 & "," & id5 & ")"))
        ' The batch itself is marked 7 in STATUS_PAYBATCH.
        Assert.Equal("7", Sql("SELECT STATUS FROM STATUS_PAYBATCH WHERE IDBATCH=" & idBatch))
        ' Only the cancelled transfer is listed and recorded.
        Assert.Contains("<id>" & id5 & "</id>", annul)
        Assert.DoesNotContain("<id>" & id4 & "</id>", annul)
        Assert.Equal(id5, Sql("SELECT GROUP_CONCAT(IDTRSVIR) FROM STATUS_VIR WHERE STATUS=13 AND IDTRSVIR IN (" & id4 & "," & id5 & ")"))
    End Sub

    <Fact>
    Public Sub MdfValTrnChangesEveryKeyGiven()
        Dim id As String = NewTransfer(1)
        ' Both keys given are written in one call, as 226 reads back.
        Assert.True(NewHost(m_strEntity).CHANGE().MdfValTrn(Values("MOTIF (s)", "motif", "REFERENCE (s)", "R2"), CLng(id)))
        Assert.Equal("R2 motif", Sql("SELECT CONCAT_WS(' ',REFERENCE,MOTIF) FROM VIR WHERE IDTRSVIR=" & id))
        ' A transfer inserted by NewTransfer has no STATUS_VIR row, so the single row here comes
        ' from MdfValTrn.
        Assert.Equal("1", Sql("SELECT COUNT(*) FROM STATUS_VIR WHERE IDTRSVIR=" & id))
    End Sub

    <Fact>
    Public Sub AllSelectedTransfersButTheRemovedOnesTakeTheNewDate()
        Dim id1 As String = NewTransfer(1), id2 As String = NewTransfer(1)
        Dim nb As Long = 0
        ' With NB_REF_ALL "ALL", NB_REF_RQ is read here as a plain list of ids, and NB_REF_RMV
        ' takes id2 back out. Only id1 gets the absolute date from nd1. The empty OBX_ACCOUNT
        ' keeps ACC1.
        NewHost(m_strEntity).CHANGE().MdfMasse(Values("NB_REF", "", "NB_REF_RMV", "x&" & id2 & "=" & id2, "NB_REF_ALL", "ALL", "NB_REF_RQ", id1 & "," & id2, "IDBATCH", "0",
                                                      "olddate", "0", "newdate", "1", "nd1", "05/05/2027", "oldcpte", "0", "OBX_ACCOUNT", "", "bankemet", ""), "1", False, nb, False)
        Assert.Equal("1 ACC1 2027-05-05", Transfer(id1))
        Assert.Equal("1 ACC1 2027-03-03", Transfer(id2))
    End Sub

    <Fact>
    Public Sub PaymentOrdersAreListedForModificationValidationAndAuthorization()
        Dim idCat As String = NewCat("OPCAT", 7)
        Sql("INSERT INTO CPTE (COMPTE,VPNAME,LIBELLE,COMPTE_ACTIF) VALUES ('A" & m_strEntity & "','" & m_strEntity & "','Main',1)")
        Dim id As String = NewOrder(NewHost(m_strEntity).ORDERPAY(), "EUR", idCat)
        Dim change As Object = NewHost(m_strEntity).CHANGE()
        ' WHERE is a join fragment appended to the listing query. crit is reused by the later
        ' lists.
        Dim crit As Object = Values("IDBATCH", "", "CURRENTPAGE", "1", "PAGESIZE", "10", "WHERE", " where CAT_TRANS_PAY.IDCAT=VIR.IDCAT and CPTE.COMPTE=VIR.ACCT_FROM")
        Dim lst As String = change.ListPayToBeMdf("7", crit)
        Assert.Contains("<lstmdf i=""7""><row><idtrsvir>" & id & "</idtrsvir>", lst)
        ' The request handed back for a selection of every row finds the same orders.
        Dim rq As String = lst.Substring(lst.IndexOf("<nb_ref_rq><![CDATA[") + 20).Split("]"c)(0)
        ' Because the entity is new, the decoded request returns a single row, the order's id.
        Assert.Equal(id, Sql(Text.Encoding.UTF8.GetString(Convert.FromBase64String(rq))))
        ' The validation list takes a whole SELECT of ids in WHERE instead of a join fragment.
        crit.Item("WHERE") = "SELECT IDTRSVIR FROM ORDERPAYDATA"
        Assert.Contains("<lstval i=""7""><row><idtrsvir>" & id & "</idtrsvir>", change.ListPayToBeVal("7", crit))

        ' Validated (ValTrn writes UPDATE ... FROM, which MariaDB rejects), the order is not listed for its creator.
        Sql("UPDATE ORDERPAYDATA SET STATUS=2 WHERE IDTRSVIR=" & id)
        ' The host's user "tester" created the order, so its authorization list is empty. Another
        ' user, at 260, sees it.
        Assert.Contains("<lstaut i=""7""></lstaut>", change.ListPayToBeAut("7", crit))
        Dim other As Object = NewHost(m_strEntity)
        other.UserName = "auth2"
        Assert.Contains("<lstaut i=""7""><row><idtrsvir>" & id & "</idtrsvir>", other.CHANGE().ListPayToBeAut("7", crit))
        ' Validating, authorizing and cancelling orders write UPDATE ... FROM too: with a pool of one connection,
        ' each refused call rolls back and gives its connection back, so the next is refused the same way.
        Dim sel As Object = Values("NB_REF", "x&" & id & "=" & id, "NB_REF_RMV", "", "NB_REF_ALL", "", "NB_REF_RQ", "", "IDBATCH", "0", "ANNUL", "", "ACTION", "VALID")
        For Each l_strJob As String In {"ValTrn", "AutTrn", "AnnulTrn"}
            ' Each job gets its own pool name, so a connection left by one job cannot affect the
            ' next.
            Dim onePool As Object = OnePoolHost(m_strEntity, l_strJob)
            ' The second call gets its connection only if the first gave it back. Otherwise it
            ' would fail on the two-second timeout rather than on SQL syntax.
            For l_i As Integer = 1 To 2
                ' Arguments are passed in the order the three jobs share: selection, type "7",
                ' False, a count of 0L, False.
                Dim l_oEx As Exception = Record.Exception(Sub() CallByName(onePool.CHANGE(), l_strJob, CallType.Method, sel, "7", False, 0L, False))
                ' ?. turns a missing exception into a Nothing message, which makes Contains fail.
                Assert.Contains("SQL syntax", l_oEx?.GetBaseException().Message)
            Next
        Next
    End Sub

    <Fact>
    Public Sub TransfersAreGroupedIntoARemittanceMadeAvailableForGeneration()
        Dim idCat As String = NewCat("VTS", 1)
        ' The profile id is one above the highest, the same scheme NewCat uses for categories.
        Sql("INSERT INTO CPTE (COMPTE,VPNAME,LIBELLE,COMPTE_ACTIF) VALUES ('A" & m_strEntity & "','" & m_strEntity & "','Main',1)",
            "INSERT INTO PROFIL_PAY (IDPROFIL,PROFORMNAME,VPNAME,TYPETRANS) SELECT COALESCE(MAX(IDPROFIL),0)+1,'FORM','" & m_strEntity & "',1 FROM PROFIL_PAY")
        Dim idProfil As String = Sql("SELECT IDPROFIL FROM PROFIL_PAY WHERE VPNAME='" & m_strEntity & "'")
        ' The two pending orders (status 4) share profile, bank, account and category, and differ
        ' only in amount.
        For Each l_strAmount As String In {"10", "20"}
            Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,AMOUNT,CURRENCY_AMOUNT,OP_DATE,ACCT_FROM,PAYEUR,DONORDRE,IDPROFIL,BANKEMET,IDCAT) VALUES ('" & m_strEntity & "',1,4," & l_strAmount & ",'EUR','2027-03-03','A" & m_strEntity & "','P1','D1'," & idProfil & ",'BANK1'," & idCat & ")")
        Next
        Dim crm As Object = NewHost(m_strEntity).CRM()
        Dim nb As Integer = 0
        ' Both orders go into a single remittance, so nb is 1.
        Assert.True(crm.CreateRemise("vts", 0L, "", nb))
        Assert.Equal(1, nb)
        ' HAVING yields a row only if all status-6 transfers of the entity share one IDREMISE and
        ' there are two of them. Otherwise Sql returns Nothing.
        Dim idRm As String = Sql("SELECT MAX(IDREMISE) FROM VIR WHERE STATUS=6 AND VPNAME='" & m_strEntity & "' HAVING COUNT(DISTINCT IDREMISE)=1 AND COUNT(*)=2")
        Assert.Equal("2 1", Sql("SELECT CONCAT_WS(' ',STATUS,VIR_TYPE) FROM REMISE WHERE IDREMISE=" & idRm))
        ' Making the remittance available for generation moves it to 7. A STATUS_REMISE row
        ' records the change, as 290 checks.
        crm.AvailableRmForGen("vts", 0L, "", Values("CORRECT_DATE_OF_REM", "1"))
        Assert.Equal("7", Sql("SELECT STATUS FROM REMISE WHERE IDREMISE=" & idRm))
        Assert.Equal("7", Sql("SELECT MAX(STATUS) FROM STATUS_REMISE WHERE IDREMISE=" & idRm))
    End Sub

    ''' <summary>A profile of the entity named p_strForm; returns its id.</summary>
    Private Function NewProfil(ByVal p_strForm As String) As String
        ' Returns the highest id under the form name, which is the row just added.
        Return Sql("INSERT INTO PROFIL_PAY (IDPROFIL,PROFORMNAME,VPNAME,TYPETRANS) SELECT COALESCE(MAX(IDPROFIL),0)+1,'" & p_strForm & "','" & m_strEntity & "',1 FROM PROFIL_PAY",
                   "SELECT MAX(IDPROFIL) FROM PROFIL_PAY WHERE PROFORMNAME='" & p_strForm & "'")
    End Function

    ''' <summary>
    ''' Two pending orders of type p_iType (EUR in p_strProfil1, USD in p_strProfil2, fees imputation 1
    ''' and 2) through CreateRemise(p_strType); asserts the number of remittances made.
    ''' </summary>
    Private Sub AssertRemises(ByVal p_iType As Integer, ByVal p_strType As String, ByVal p_strProfil1 As String, ByVal p_strProfil2 As String, ByVal p_iRemises As Integer)
        ' Each entry fills CURRENCY_AMOUNT, PAYE, IDPROFIL and IMP_FRAIS. PAYE is "N" plus the
        ' entity, the beneficiary that 335 registers.
        For Each l_strOrder As String In {"'EUR','N" & m_strEntity & "'," & p_strProfil1 & ",1", "'USD','N" & m_strEntity & "'," & p_strProfil2 & ",2"}
            Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,AMOUNT,OP_DATE,ACCT_FROM,BANKEMET,CURRENCY_AMOUNT,PAYE,IDPROFIL,IMP_FRAIS) VALUES ('" & m_strEntity & "'," & p_iType & ",4,10,'2027-03-03','A" & m_strEntity & "','BANK1'," & l_strOrder & ")")
        Next
        Dim nb As Integer = 0
        Assert.True(NewHost(m_strEntity).CRM().CreateRemise(p_strType, 0L, "", nb))
        Assert.Equal(p_iRemises, nb)
    End Sub

    <Fact>
    Public Sub RemittancesBreakOnFeesImputationAndTakeANullFinalityOrType()
        ' The profile groups on fees imputation (not cheques and debits) and on finality (debits on type
        ' too); the two orders of a type differ in fees imputation and have a null FINALITY and VIR_MODE.
        Sql("INSERT INTO CPTE (COMPTE,VPNAME,LIBELLE,COMPTE_ACTIF) VALUES ('A" & m_strEntity & "','" & m_strEntity & "','Main',1)")
        For Each l_strKey As String In {"Vtsamefeesimputation", "Vtsamefinality", "Vdsamefeesimputation", "Vdsamefinality", "Visamefeesimputation", "chqsamefinality", "prsametype", "prsamefinality"}
            ' The rows go to the payapp database, keyed by form name "F" plus the entity, the form
            ' of the profile created at 320.
            SqlOn("payapp", "INSERT INTO PROFILE_VALUE VALUES ('','F" & m_strEntity & "','" & l_strKey & "','YES')")
        Next
        Dim idProfil As String = NewProfil("F" & m_strEntity)
        ' The pairs here bind types 1 to 6 to "vts", "vdom", "vint", "vcom", "chq" and "prelev". A
        ' type's count is 2 when its orders are split and 1 when they are not.
        AssertRemises(1, "vts", idProfil, idProfil, 2)
        AssertRemises(2, "vdom", idProfil, idProfil, 2)
        AssertRemises(3, "vint", idProfil, idProfil, 2)
        AssertRemises(5, "chq", idProfil, idProfil, 1)
        AssertRemises(6, "prelev", idProfil, idProfil, 1)
    End Sub

    <Fact>
    Public Sub EachProfileAndEachSideOfTheMetropolitanSplitGetsItsOwnRemittance()
        ' Cheques and commercial transfers: one order in each of two profiles grouped on nothing.
        ' Domestic and international transfers: an FR agency pays an FR bank in EUR and in USD.
        Dim e As String = m_strEntity
        ' The account's agency and the beneficiary's bank are both in FR, which places the
        ' domestic and international orders in the metropolitan case.
        Sql("INSERT INTO CPTE (COMPTE,VPNAME,LIBELLE,COMPTE_ACTIF,CODEAGENCE) VALUES ('A" & e & "','" & e & "','Main',1,'G" & e & "')",
            "INSERT INTO AGENCE (CODEAGENCE,CODEPAYS) VALUES ('G" & e & "','FR')",
            "INSERT INTO BENEF (VPNAME,BENEF_NAME,BENEF_BANK_COUNTRY) VALUES ('" & e & "','N" & e & "','FR')")
        For Each l_strKey As String In {"Vdmetropolitanremittance", "Vimetropolitanremittance"}
            SqlOn("payapp", "INSERT INTO PROFILE_VALUE VALUES ('','M" & e & "','" & l_strKey & "','YES')")
        Next
        ' Profiles P and Q have no PROFILE_VALUE rows, yet their two orders still form two
        ' remittances because they differ in profile.
        AssertRemises(4, "vcom", NewProfil("P" & e), NewProfil("Q" & e), 2)
        AssertRemises(5, "chq", NewProfil("R" & e), NewProfil("S" & e), 2)
        Dim idProfil As String = NewProfil("M" & e)
        ' Under the metropolitan split of form M, the EUR order and the USD order each get their
        ' own remittance.
        AssertRemises(2, "vdom", idProfil, idProfil, 2)
        AssertRemises(3, "vint", idProfil, idProfil, 2)
        ' Commercial transfers of a unit-remittance profile from two issuing banks: each bank's row
        ' makes the remittances of its own orders only, so those of one bank follow each other.
        SqlOn("payapp", "INSERT INTO PROFILE_VALUE VALUES ('','U" & e & "','Vcunitremittance','YES')")
        Dim idUnit As String = NewProfil("U" & e)
        ' The orders alternate banks BANK1, BANK2, BANK1, and all use the unit-remittance profile.
        For Each l_strBank As String In {"BANK1", "BANK2", "BANK1"}
            Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,AMOUNT,OP_DATE,ACCT_FROM,BANKEMET,CURRENCY_AMOUNT,IDPROFIL) VALUES ('" & e & "',4,4,10,'2027-03-03','A" & e & "','" & l_strBank & "','EUR'," & idUnit & ")")
        Next
        Dim nb As Integer = 0
        Assert.True(NewHost(e).CRM().CreateRemise("vcom", 0L, "", nb))
        ' Under the unit-remittance profile, each order becomes its own remittance.
        Assert.Equal(3, nb)
        ' Assert.Contains checks that the banks, listed in remittance order, match one of the two
        ' strings allowed. In both, BANK1's two remittances are adjacent.
        Assert.Contains(Sql("SELECT GROUP_CONCAT(BANKEMET ORDER BY IDREMISE) FROM VIR WHERE STATUS=6 AND IDPROFIL=" & idUnit), {"BANK1,BANK1,BANK2", "BANK2,BANK1,BANK1"})
    End Sub

End Class
