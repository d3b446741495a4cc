' Jobs of MANDATS, RECURRENCE, HISTORY, RULES and PROCEDURE reached through PAYMENT.PAYMENT as the host
' does. Rows that other parts create (profiles, entities, beneficiaries, transfers, remittances, batches,
' files, recurrences) are written here with plain SQL.
' The bank status returns lock REMISE and VIR with LOCK TABLES, which can deadlock with a constitution
' running at the same time; the classes that make remittances share this collection.
<Collection("Remittances")>
Public Class MandatHistoryTests

    ''' <summary>
    ''' This one number names the entity ("H" plus seven digits). It also keys the profile, category
    ''' and recurrence rows that the tests insert, which ties those rows to this test's entity.
    ''' </summary>
    Private ReadOnly m_lngId As Long = DateTime.Now.Ticks Mod 10000000
    Private ReadOnly m_strEntity As String = "H" & m_lngId.ToString("0000000")

    ''' <summary>The entity's profile grants the mandate function; creditor entity and SEPA debtor DEB1 exist.</summary>
    Private Sub GrantMandates()
        ' The profile is keyed by m_lngId and grants PAYMDTE. The creditor entity is named after
        ' the test entity plus "C", which is the PAYE value NewMandate sends. The debtor DEB1 is a
        ' beneficiary of the test entity.
        Sql("INSERT INTO PRF (IDPRF,PROFIL,VPNAME) VALUES (" & m_lngId & ",'mandates','" & m_strEntity & "')",
            "INSERT INTO PRF_FN (IDPRF,FNNAME) VALUES (" & m_lngId & ",'PAYMDTE')",
            "INSERT INTO ENTITE (VPNAME,NOM,TYPE_PARTENAIRE) VALUES ('" & m_strEntity & "C','Creditor',0)",
            "INSERT INTO BENEF (VPNAME,BENEF_NAME,BENEF_LABEL,BENEF_RIB,TYPE,BENEF_BANK_COUNTRY) VALUES ('" & m_strEntity & "','DEB1','Debtor one','FR7630006000011234567890189',2,'FR')")
    End Sub

    ''' <summary>
    ''' The default creation values come first, and the extra arguments are appended after them as
    ''' name/value pairs. p_arrMore must therefore have an even length, or the i + 1 index runs past
    ''' its end. The id is read back by reference, so each reference must be unique within the
    ''' entity.
    ''' </summary>
    Private Function NewMandate(ByVal p_oMandat As Object, ByVal p_strRef As String, ParamArray p_arrMore() As String) As String
        Dim l_oValues As Object = Values("REF", p_strRef, "PAYE", m_strEntity & "C", "PAYEUR", "DEB1", "COUNTRY", "FR", "KEY", "12", "CODE", "ZZZ", "ID", "123456", "DATESIGN", "05/05/2026", "TYPERECUR", "1")
        For i As Integer = 0 To p_arrMore.Length - 1 Step 2
            l_oValues.Add(p_arrMore(i), p_arrMore(i + 1))
        Next
        p_oMandat.CreateMandat(l_oValues)
        Return Sql("SELECT IDMANDAT FROM MANDAT WHERE VPNAME = '" & m_strEntity & "' AND REFERENCE = '" & p_strRef & "'")
    End Function

    ''' <summary>A remittance of one transfer in a batch (status 2) and a file; returns the transfer id, which is also the file id.</summary>
    Private Function NewRemittance(ByRef p_strIdRm As String, ByRef p_strIdBatch As String) As String
        ' The category id reuses m_lngId, and the account is "A" plus the entity name. The history
        ' test's where clause joins VIR to both of these rows.
        Dim l_strIdCat As String = m_lngId.ToString()
        Sql("INSERT INTO CAT_TRANS_PAY (IDCAT,VPNAME,TYPETRANS,LIBELLE) VALUES (" & l_strIdCat & ",'" & m_strEntity & "',2,'Suppliers')",
            "INSERT INTO CPTE (COMPTE,VPNAME,DEVISE) VALUES ('A" & m_strEntity & "','" & m_strEntity & "','EUR')")
        ' A batch in status 2 is the waiting state that the procedure test replays and cancels.
        p_strIdBatch = Sql("INSERT INTO PAYBATCH (STATUS,APP_DESC,REC_DATE) VALUES (2,'Import',{fn now()})")
        p_strIdRm = Sql("INSERT INTO REMISE (VPNAME,VIR_TYPE,STATUS,LIB_REMISE,REC_DATE,VUNAME,FULLVUNAME) VALUES ('" & m_strEntity & "',2,1,'Remittance',{fn now()},'tester','Test User')")
        ' The transfer ties together the remittance, the batch, the category and the account made
        ' just above. Its amount of 10.5 EUR is the figure the history summaries report.
        Dim l_strIdTrs As String = Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,IDREMISE,IDBATCH,IDCAT,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,REFERENCE,OP_DATE,PAYE) VALUES ('" &
                                       m_strEntity & "',2,1," & p_strIdRm & "," & p_strIdBatch & "," & l_strIdCat & ",'A" & m_strEntity & "',10.5,'EUR','INV1',{fn now()},'DEB1')")
        ' IDFIC is set to the transfer id, so the file id equals the transfer id. The status-1
        ' rows give the history status lists something to show.
        Sql("INSERT INTO PAYCORRID (IDFIC,IDREMISE,IDTRSVIR) VALUES (" & l_strIdTrs & "," & p_strIdRm & "," & l_strIdTrs & ")",
            "INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_FULLVUNAME) VALUES (" & p_strIdRm & ",1,{fn now()},'Test User')",
            "INSERT INTO STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE,STATUS_FULLVUNAME) VALUES (" & l_strIdTrs & ",1,{fn now()},'Test User')")
        Return l_strIdTrs
    End Function

    ''' <summary>
    ''' Reads one STATUS value by key. The table and key are spliced in as text, so this works for
    ''' any table with a STATUS column.
    ''' </summary>
    Private Function Status(ByVal p_strTable As String, ByVal p_strKey As String, ByVal p_strId As String) As String
        Return Sql("SELECT STATUS FROM " & p_strTable & " WHERE " & p_strKey & " = " & p_strId)
    End Function

    <Fact>
    Public Sub MandatesAreCreatedListedChangedAndKeepTheirHistory()
        GrantMandates()
        Dim mandat As Object = NewHost(m_strEntity).MANDAT()
        Dim id As String = NewMandate(mandat, "RUM1")
        Dim lst As String = mandat.LstMandats("1", "10")
        Assert.Equal(id, Tag(lst, "id"))
        ' The creditor id joins COUNTRY, KEY, CODE and ID: "FR" + "12" + "ZZZ" + "123456" gives
        ' FR12ZZZ123456. A newly created mandate has status 0.
        Assert.Equal("FR12ZZZ123456", Tag(lst, "idcrean"))
        Assert.Equal("0", Tag(lst, "status"))
        Assert.Contains("<cmd>ADD</cmd>", mandat.ViewMandat("ADD", "", Values()))

        Dim goAsync As Boolean = True, nbMdf As Long = 0
        ' NB_REF is a query-like string whose values after "=" are mandate ids. goAsync and nbMdf
        ' are passed by reference and come back as False and 1 for this single mandate, whose
        ' payer moves from DEB1 to DEB2.
        mandat.MdfMasse(Values("NB_REF", "x&r=" & id, "NB_REF_RMV", "", "NB_REF_ALL", "", "NB_REF_RQ", "", "INIT_PAYEUR", "DEB1", "NEW_PAYEUR", "DEB2"), goAsync, nbMdf, False)
        Assert.Equal(1L, nbMdf)
        Assert.False(goAsync)
        ' Changing to status 1 with a cause returns False here, and the mandate's status becomes
        ' 1.
        Assert.False(mandat.ChgStatusMandat(Values("NB_REF", "x&r=" & id, "CAUSE", "signed"), 1))
        Assert.Equal("DEB2", Sql("SELECT PAYEUR FROM MANDAT WHERE IDMANDAT = " & id))
        Assert.Equal("1", Status("MANDAT", "IDMANDAT", id))
        Dim hst As String = mandat.HstMandats(id, "1", "10")
        ' Three history rows are expected at this point, and one of them keeps the signing cause
        ' with action 4.
        Assert.Contains("<numelmnt>3</numelmnt>", hst)
        Assert.Contains("<m><![CDATA[signed]]></m><a>4</a>", hst)

        ' A type-6 transfer is linked by IDMANDAT, and a type-6 category is keyed by m_lngId, so
        ' ListTrn can show it with reference DD1.
        Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,IDMANDAT,IDCAT,REFERENCE,AMOUNT,CURRENCY_AMOUNT,OP_DATE) VALUES ('" & m_strEntity & "',6,1," & id & "," & m_lngId & ",'DD1',5,'EUR',{fn now()})",
            "INSERT INTO CAT_TRANS_PAY (IDCAT,VPNAME,TYPETRANS,LIBELLE) VALUES (" & m_lngId & ",'" & m_strEntity & "',6,'Debits')")
        Assert.Equal("DD1", Tag(mandat.ListTrn("1", "10", id), "ref"))

        ' Only a mandate created incomplete (status 3) is removed.
        Dim idIncomplete As String = NewMandate(mandat, "RUM2", "INCOMP", "OK")
        Assert.Equal("3", Status("MANDAT", "IDMANDAT", idIncomplete))
        mandat.SuppMandat(idIncomplete)
        ' id is in status 1, so SuppMandat leaves it in place. The counts check that one mandate
        ' was removed and the other kept.
        mandat.SuppMandat(id)
        Assert.Equal("0", Sql("SELECT COUNT(*) FROM MANDAT WHERE IDMANDAT = " & idIncomplete))
        Assert.Equal("1", Sql("SELECT COUNT(*) FROM MANDAT WHERE IDMANDAT = " & id))
    End Sub

    <Fact>
    Public Sub MandatesAreImportedAndMigratedWithTheirRejects()
        GrantMandates()
        Dim mandat As Object = NewHost(m_strEntity).MANDAT()
        ' A temporary folder per entity holds the input file, the rejects file and the successes
        ' file.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), m_strEntity)
        IO.Directory.CreateDirectory(dir)
        Dim xml As String = IO.Path.Combine(dir, "mdt.xml"), rej As String = IO.Path.Combine(dir, "rej.xml"), suc As String = IO.Path.Combine(dir, "suc.xml")
        ' Template: {0} is the reference, {1} the recurrence type and {2} extra data elements.
        Dim item As String = "<mandate><key><idcreditor>FR12ZZZ654321</idcreditor><reference>{0}</reference></key><data><reference>{0}</reference><payee_alias>" & m_strEntity &
                             "C</payee_alias><idcreditor>FR12ZZZ654321</idcreditor><payor_code>DEB1</payor_code><sign_date>05/05/2026</sign_date><recurrence_type>{1}</recurrence_type>{2}</data></mandate>"
        IO.File.WriteAllText(xml, "<mandate_list>" & String.Format(item, "IMP1", "1", "") & String.Format(item, "IMP2", "7", "") & "</mandate_list>")
        Dim nbCrea, nbMod, nbRej As Integer
        ' The call returns False here and fills the three counters by reference. IMP2, with
        ' recurrence type 7, is rejected with ERR12, and IMP1 is created.
        Assert.False(mandat.ImportMandate(rej, suc, nbCrea, nbMod, nbRej, xml))
        Assert.Equal({1, 0, 1}, {nbCrea, nbMod, nbRej})
        Assert.Contains("IDS_IMP_MANDAT_ERR12", IO.File.ReadAllText(rej))
        Assert.Contains("IMP1", IO.File.ReadAllText(suc))
        ' The imported mandate is stored with status 1, SOURCE 1 and a migration flag of 0.
        Assert.Equal("1", Sql("SELECT STATUS FROM MANDAT WHERE VPNAME = '" & m_strEntity & "' AND REFERENCE = 'IMP1' AND SOURCE = 1 AND DATE_MIGR_FLAG = 0"))

        ' Migration takes only mandates flagged MIGRATE, with their migration date.
        IO.File.WriteAllText(xml, "<mandate_list>" & String.Format(item, "MIG1", "1", "<migrate>MIGRATE</migrate><migration_date>05/06/2026</migration_date>") &
                                  String.Format(item, "MIG2", "1", "<migrate>NEW</migrate>") & "</mandate_list>")
        ' The counters again read 1, 0, 1, not 2, 0, 2, so each call sets them rather than adding
        ' to earlier values. MIG2 is marked NEW and is rejected. MIG1 is stored with flag 1.
        Assert.False(mandat.MigrateMandate(rej, suc, nbCrea, nbMod, nbRej, xml))
        Assert.Equal({1, 0, 1}, {nbCrea, nbMod, nbRej})
        Assert.Contains("IDS_MDT_NOT_MIGRMDTE", IO.File.ReadAllText(rej))
        ' The expected value shows the migration date text is read day first.
        Assert.Equal("2026-05-06", CDate(Sql("SELECT DATE_MIGR FROM MANDAT WHERE VPNAME = '" & m_strEntity & "' AND REFERENCE = 'MIG1' AND DATE_MIGR_FLAG = 1")).ToString("yyyy-MM-dd"))
    End Sub

    <Fact>
    Public Sub DelMandatDeletesTheSelectedInactiveMandates()
        GrantMandates()
        Dim mandat As Object = NewHost(m_strEntity).MANDAT()
        Dim id1 As String = NewMandate(mandat, "RUM1"), id2 As String = NewMandate(mandat, "RUM2"), id3 As String = NewMandate(mandat, "RUM3"), id4 As String = NewMandate(mandat, "RUM4")
        ' id2 becomes active with status 1. The other three stay at status 0.
        Assert.False(mandat.ChgStatusMandat(Values("NB_REF", "x&r=" & id2, "CAUSE", "signed"), 1))
        ' The active mandate and, in ALL mode, the removed one stay.
        Assert.False(mandat.DelMandat(Values("NB_REF", "x&" & id1 & "=" & id1 & "&" & id2 & "=" & id2, "NB_REF_RMV", "", "NB_REF_ALL", "", "NB_REF_RQ", "")))
        ' In ALL mode, the candidates come from NB_REF_RQ, the Base64 of "id3,id4". NB_REF_RMV
        ' lists id4 as unselected, so only id3 is deleted.
        Assert.False(mandat.DelMandat(Values("NB_REF", "", "NB_REF_RMV", "x&" & id4 & "=" & id4, "NB_REF_ALL", "ALL", "NB_REF_RQ", Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(id3 & "," & id4)))))
        ' Trace: id1 and id3 are gone, and the ordered GROUP_CONCAT leaves id2 and id4.
        Assert.Equal(id2 & "," & id4, Sql("SELECT GROUP_CONCAT(IDMANDAT ORDER BY IDMANDAT) FROM MANDAT WHERE VPNAME = '" & m_strEntity & "'"))
    End Sub

    <Fact>
    Public Sub MandateJobsRefuseEntitiesWithoutTheFunctionAndWrongRequests()
        ' Before GrantMandates, the entity's profile lacks PAYMDTE, so even listing is refused.
        Assert.Contains("IDS_MDTE_ACCESS_ERROR", Assert.ThrowsAny(Of Exception)(Sub() NewHost(m_strEntity).MANDAT().LstMandats("1", "10")).Message)
        GrantMandates()
        Dim mandat As Object = NewHost(m_strEntity).MANDAT()
        Assert.Contains("IDS_MDTE_WRONG_MODIF_TYPE", Assert.ThrowsAny(Of Exception)(Sub() mandat.ModMandat(Values("MDTID", "1"))).Message)
        ' Status 3 is not one that ChgStatusMandat accepts.
        Assert.Contains("Unknown Status", Assert.ThrowsAny(Of Exception)(Sub() mandat.ChgStatusMandat(Values("NB_REF", "x&r=1"), 3)).Message)
    End Sub

    <Fact>
    Public Sub RecurrenceScheduleIsShownAndOnlyAStoppedRecurrenceIsChanged()
        Dim host As Object = NewHost(m_strEntity)
        ' "*" asks about any type, and no recurrence exists yet, so the answer is False.
        Assert.False(host.RULES().ExistRecur("*"))
        ' Creates a recurrence of VIR_TYPE 2 keyed by m_lngId, not stopped (STOPVIR 0), with a
        ' single schedule row.
        Sql("INSERT INTO ENTITE (VPNAME,NOM) VALUES ('" & m_strEntity & "C','Creditor')",
            "INSERT INTO BENEF (VPNAME,BENEF_NAME,BENEF_LABEL,BENEF_RIB) VALUES ('" & m_strEntity & "','DEB1','Debtor one','FR7630006000011234567890189')",
            "INSERT INTO VIR_RECCUR (IDTRSVIRRECCUR,VPNAME,VIR_TYPE,PAYE,BENEF_NAME,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,REFERENCE,REC_TYPE,REC_INTERVAL,REC_START_DATE,STOPVIR) VALUES (" &
                m_lngId & ",'" & m_strEntity & "',2,'" & m_strEntity & "C','DEB1','ACC1',12.5,'EUR','RENT',2,1,{ts '2026-01-10 00:00:00'},0)",
            "INSERT INTO ECHEANCE (IDTRSVIRRECCUR,RANK,DATE_ECHEANCE,STATUS,VPNAME) VALUES (" & m_lngId & ",1,{ts '2026-01-10 00:00:00'},0,'" & m_strEntity & "')")
        ' ExistRecur answers True only for the type of the recurrence inserted.
        Assert.True(host.RULES().ExistRecur("2"))
        Assert.False(host.RULES().ExistRecur("3"))

        Dim rec As Object = host.RECURRENCE()
        Dim sched As String = rec.DisplayEcheancier(m_lngId.ToString(), "2")
        ' The payer is shown as its code and label joined by " - ".
        Assert.Equal("DEB1 - Debtor one", Tag(sched, "payeur"))
        Assert.Contains("<r>51</r>", sched)
        ' While STOPVIR is 0 the change is not applied, so the schedule still reaches rank 51.
        rec.MdfVirRec(m_lngId.ToString(), "2", Values("AMOUNT", "20", "END_DATE", "10/10/2026"))
        Assert.Contains("<r>51</r>", rec.DisplayEcheancier(m_lngId.ToString(), "2"))
        ' Once stopped, the same change applies. The amount becomes 20.00 and the end date cuts
        ' the schedule so that its last rank is 9.
        Sql("UPDATE VIR_RECCUR SET STOPVIR = 1 WHERE IDTRSVIRRECCUR = " & m_lngId)
        rec.MdfVirRec(m_lngId.ToString(), "2", Values("AMOUNT", "20", "END_DATE", "10/10/2026"))
        sched = rec.DisplayEcheancier(m_lngId.ToString(), "2")
        Assert.Equal("20.00", Tag(sched, "amount"))
        Assert.Contains("<r>9</r>", sched)
        Assert.DoesNotContain("<r>10</r>", sched)
        ' With no schedule rows left, the display raises an error instead of returning a schedule.
        Sql("DELETE FROM ECHEANCE WHERE IDTRSVIRRECCUR = " & m_lngId)
        Assert.Contains("ECHEANCE TABLE WAS NOT INITIALIZED", Assert.ThrowsAny(Of Exception)(Sub() rec.DisplayEcheancier(m_lngId.ToString(), "2")).Message)
    End Sub

    <Fact>
    Public Sub VirTypesFollowTheUsersPaymentFunctions()
        ' The profile for user tester grants SAISVDOM and SAISPREL within group PAYEFR. GRPFN and
        ' FNTRSW link both functions to that group.
        Sql("INSERT INTO PRF (IDPRF,PROFIL,VPNAME) VALUES (" & m_lngId & ",'payments','" & m_strEntity & "')",
            "INSERT INTO PRU (IDPRF,VUNAME) VALUES (" & m_lngId & ",'tester')",
            "INSERT INTO PRF_FN (IDPRF,FNNAME,VXNAME) VALUES (" & m_lngId & ",'SAISVDOM','PAYEFR'),(" & m_lngId & ",'SAISPREL','PAYEFR')",
            "INSERT INTO GRPFN (IDGRPFN,VXNAMEWEB) VALUES (" & m_lngId & ",'PAYEFR')",
            "INSERT INTO FNTRSW (FNNAME,IDGRPFN) VALUES ('SAISVDOM'," & m_lngId & "),('SAISPREL'," & m_lngId & ")")
        Dim rules As Object = NewHost(m_strEntity).RULES()
        ' An empty filter gives the types of all granted functions, comma-joined: 2 and 6. The
        ' filter is an SQL list of quoted names. SAISVINT is not granted, so only SAISPREL's type
        ' 6 remains.
        Assert.Equal("2,6", rules.GetVirTypeByFunc(""))
        Assert.Equal("6", rules.GetVirTypeByFunc("'SAISPREL','SAISVINT'"))
    End Sub

    <Fact>
    Public Sub HistoryListsRemittancesTransfersFilesAndTheirStatuses()
        Dim idRm As String = Nothing, idBatch As String = Nothing
        Dim idTrs As String = NewRemittance(idRm, idBatch)
        Dim hst As Object = NewHost(m_strEntity).HST()
        ' The where clause joins VIR to the category and account rows that NewRemittance created.
        Dim where As String = " WHERE VIR.IDCAT = CAT_TRANS_PAY.IDCAT AND VIR.ACCT_FROM = CPTE.COMPTE AND CPTE.VPNAME = VIR.VPNAME"
        Dim lst As String = hst.LstHstRm("2", where, "1", "10")
        Assert.Equal(idRm, Tag(lst, "idremise"))
        Assert.Equal(idBatch, Tag(lst, "idbatch"))
        Assert.Contains("<s>1</s><sf><![CDATA[Test User]]></sf>", hst.HstRmStatusList("2", idRm))
        lst = hst.LstHstTrs("2", where, "1", "10")
        Assert.Equal(idTrs, Tag(lst, "idtrsvir"))
        ' The stored 10.5 is listed with two decimals.
        Assert.Equal("10.50", Tag(lst, "amount"))
        Assert.Equal("Test User", Tag(hst.HstTrsStatusList("2", idTrs), "status_fullvuname"))
        ' The file row is listed under the transfer's id, because NewRemittance made the two
        ' equal.
        Assert.Contains("<idfic>" & idTrs & "</idfic><nbtrs>1</nbtrs><nbrm>1</nbrm>", hst.LstHstFile("2", where, "", "1", "10"))
        ' The batch summary counts one remittance and one transfer. The remittance summary counts
        ' only transfers.
        Assert.Equal("<resume><nbrm>1</nbrm><nbtrs>1</nbtrs><sum>10.50</sum><cur>EUR</cur></resume>", hst.ResumeHstBatch(idBatch, "2"))
        Assert.Equal("<resume><nbtrs>1</nbtrs><sum>10.50</sum><cur>EUR</cur></resume>", hst.ResumeHstRm(idRm, "2"))
    End Sub

    <Fact>
    Public Sub BankStatusReturnsUpdateFilesTransfersAndOrders()
        Dim idRm As String = Nothing, idBatch As String = Nothing
        Dim idTrs As String = NewRemittance(idRm, idBatch)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), m_strEntity & "sts.xml")
        ' The first message is a file-level status for file id idTrs: 3003 with reason AC04. The
        ' second is a transaction-level status for the same transfer: 3005 with reason AM04.
        IO.File.WriteAllText(file, "<pain.raldevio.001_list><pain.raldevio.001><GrpHdr><Msgreturn><Tp>PSR</Tp><Id>M1</Id><CreDtTm>2026-12-14</CreDtTm></Msgreturn>" &
            "<OrnglFile><ID>" & idTrs & "</ID><Sts>3003</Sts><Rsn>AC04</Rsn></OrnglFile></GrpHdr></pain.raldevio.001><pain.raldevio.001><GrpHdr><Msgreturn><Tp>PSR</Tp><Id>M2</Id>" &
            "<CreDtTm>2026-12-15</CreDtTm></Msgreturn></GrpHdr><TxInfAndSts><OrgnlInstrId>" & idTrs & "</OrgnlInstrId><TxSts>3005</TxSts><StsRsnInf><StsRsn><Cd>AM04</Cd></StsRsn></StsRsnInf></TxInfAndSts></pain.raldevio.001></pain.raldevio.001_list>")
        Dim hst As Object = NewHost(m_strEntity).HST()
        Assert.True(hst.ProcessStatusFile(file))
        ' The file-level status lands on the remittance, and the transaction status lands on the
        ' transfer.
        Assert.Equal("3003", Status("REMISE", "IDREMISE", idRm))
        Assert.Equal("3005", Status("VIR", "IDTRSVIR", idTrs))
        ' The cause joins the message type and the reason: "PSR" + " " + "AC04".
        Assert.Equal("PSR AC04", Sql("SELECT CAUSE FROM STATUS_REMISE WHERE STATUS = 3003 AND IDREMISE = " & idRm))
        ' The transfer gets two status rows above 3000, one from each message.
        Assert.Equal("2", Sql("SELECT COUNT(*) FROM STATUS_VIR WHERE STATUS > 3000 AND IDTRSVIR = " & idTrs))

        ' An order of an entity whose central partner is the current entity goes back to the status given.
        Sql("INSERT INTO ENTITE (VPNAME,NOM,NAME_CP) VALUES ('" & m_strEntity & "S','Subsidiary','" & m_strEntity & "')")
        Dim idOp As String = Sql("INSERT INTO ORDERPAYDATA (VPNAME,STATUS,IDBATCHOPCP,AMOUNT,CURRENCY_AMOUNT,OP_DATE) VALUES ('" & m_strEntity & "S',12,5,3,'EUR',{fn now()})")
        ' Called with "2", the method returns 0 and leaves the order unchanged. Called with "7",
        ' it returns 1, sets status 1 and writes a status row under user tester.
        Assert.Equal(0, hst.HstUpdateStatus("2", "1", idOp))
        Assert.Equal(1, hst.HstUpdateStatus("7", "1", idOp))
        Assert.Equal("1", Status("ORDERPAYDATA", "IDTRSVIR", idOp))
        Assert.Equal("tester", Sql("SELECT STATUS_VUNAME FROM ORDERPAYSTATUS WHERE STATUS = 1 AND IDTRSVIR = " & idOp))
    End Sub

    <Fact>
    Public Sub EbicsStatusReturnsReconcileTheTransferOrders()
        ' A transfer-history row with order id O1 and TYPE 3.
        Sql("INSERT INTO HST_TRF (VPNAME,ORDERID,MODETRF,ACCES,TYPE) VALUES ('" & m_strEntity & "','O1',0,0,3)")
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), m_strEntity & "ebics.xml")
        IO.File.WriteAllText(file, "<pain.raldevio.001_list><pain.raldevio.001><GrpHdr><Msgreturn><Tp>PSR</Tp><Id>M1</Id><CreDtTm>2026-12-14</CreDtTm></Msgreturn></GrpHdr>" &
            "<OrgnlGrpInfAndSts><OrgnlMsgId>O1</OrgnlMsgId><GrpSts>3008</GrpSts><StsRsnInf><StsRsn><Cd>NONE</Cd></StsRsn></StsRsnInf></OrgnlGrpInfAndSts></pain.raldevio.001></pain.raldevio.001_list>")
        ' A group status whose OrgnlMsgId is O1 resets that row's TYPE to 0. It also records an
        ' event with IDINT M1 whose label names the partner.
        Assert.True(NewHost(m_strEntity).HST().ProcessStatusEbics(file))
        Assert.Equal("0", Sql("SELECT TYPE FROM HST_TRF WHERE VPNAME = '" & m_strEntity & "'"))
        Assert.Equal("M1", Sql("SELECT IDINT FROM EVENT WHERE LIBELLE1 LIKE '%Partner:" & m_strEntity & ";%'"))
    End Sub

    <Fact>
    Public Sub FailedItemsAreListedReplayedCancelledAndChanged()
        Dim idRm As String = Nothing, idBatch As String = Nothing
        Dim idTrs As String = NewRemittance(idRm, idBatch)
        Dim proc As Object = NewHost(m_strEntity).PROCEDURE()
        ' Mode "3" filters by remittance id. Mode "4" filters by label text, and "Remit" is a
        ' prefix of "Remittance".
        Assert.Equal(idTrs, Tag(proc.LstProcExcep("3", idRm), "idtrs"))
        Assert.Equal(idRm, Tag(proc.LstProcExcep("4", "Remit"), "idrem"))
        ' The batch summary shows one remittance, one transfer and batch status 2.
        Assert.Contains("<nbrm>1</nbrm><nbtrs>1</nbtrs><s>2</s>", proc.LstProcExcepBatch("1", idBatch))
        Assert.Equal(idTrs, Tag(proc.LstProcExcepFile("1", idTrs), "idfic"))
        ' The file can be found by its id, or listed with mode "0" and an empty filter.
        Assert.Equal(idTrs, Tag(proc.LstProcExcepFile("0", ""), "idfic"))

        ' Replay sets the transfer to 6 and the remittance to 7. The batch must still be in status
        ' 2 afterwards, since the cancellation that follows takes effect: batch 7, transfer 13,
        ' remittance 6.
        proc.ReplayBatch(idBatch)
        Assert.Equal({"6", "7"}, {Status("VIR", "IDTRSVIR", idTrs), Status("REMISE", "IDREMISE", idRm)})
        proc.AnnulBatch(idBatch)
        Assert.Equal({"7", "13", "6"}, {Status("PAYBATCH", "IDBATCH", idBatch), Status("VIR", "IDTRSVIR", idTrs), Status("REMISE", "IDREMISE", idRm)})
        ' A batch no longer waiting (status 2) is neither replayed nor cancelled again.
        proc.ReplayBatch(idBatch)
        Assert.Equal("13", Status("VIR", "IDTRSVIR", idTrs))

        ' The transfer is first set to status 3003, then ModifyFile sets it to 8 by file id.
        ' AnnulFile then sets 13 and writes a status row with IDCAUSE 14.
        Sql("UPDATE VIR SET STATUS = 3003 WHERE IDTRSVIR = " & idTrs)
        proc.ModifyFile(idTrs, "8")
        Assert.Equal("8", Status("VIR", "IDTRSVIR", idTrs))
        proc.AnnulFile(idTrs)
        Assert.Equal("13", Status("VIR", "IDTRSVIR", idTrs))
        Assert.Equal("14", Sql("SELECT IDCAUSE FROM STATUS_VIR WHERE IDCAUSE = 14 AND IDTRSVIR = " & idTrs))
    End Sub

End Class
