' Jobs no other test reaches (IMP Enrichment and CheckErr, the CutOffTime jobs, ORDERPAY's counterpart names),
' through PAYMENT.PAYMENT as the host does. Rows that other parts create (entities, calendars, categories,
' models, transfers) are written with plain SQL.
Public Class CoverageTests

    Private ReadOnly m_lngId As Long = DateTime.Now.Ticks Mod 10000000
    Private ReadOnly m_strEntity As String = "V" & m_lngId.ToString("0000000")

    <Fact>
    Public Sub EnrichmentFillsTheEmptyFieldsOfABatchFromItsImportModel()
        Dim e As String = m_strEntity
        Sql("INSERT INTO CAT_TRANS_PAY (IDCAT,VPNAME,TYPETRANS,LIBELLE) VALUES (" & m_lngId & ",'" & e & "',2,'Suppliers')",
            "INSERT INTO VIR_TEMPLATE (VPNAME,VIR_TYPE,AS_IMPORT,TEMPLATE_NAME,IDCAT,DONORDRE,REFERENCE,MOTIF,IMP_FRAIS) VALUES ('" & e & "',2,1,'M1'," & m_lngId & ",'D1','TPLREF','model',2)",
            "INSERT INTO VIR_TMP (VPNAME,VIR_TYPE,IDBATCH,IDCAT,BANKEMET,DONORDRE,ACCT_FROM,PAYE,MOTIF) VALUES ('" & e & "',2," & m_lngId & "," & m_lngId & ",'B1','D1','A1','P1','own')")
        Dim imp As Object = NewHost(m_strEntity).IMPORTATION()
        Assert.True(imp.Enrichment("vdom", m_lngId, "0", "", "0", "1", ""))
        Assert.Equal("TPLREF|own|2", Sql("SELECT CONCAT_WS('|',REFERENCE,MOTIF,IMP_FRAIS) FROM VIR_TMP WHERE IDBATCH = " & m_lngId))
        Sql("UPDATE VIR_TMP SET DONORDRE = 'D2' WHERE IDBATCH = " & m_lngId)
        Assert.False(imp.Enrichment("vdom", m_lngId, "0", "", "0", "1", ""))
        ' A model applied to the first order counts though the last one finds none.
        Sql("UPDATE VIR_TMP SET DONORDRE = 'D1' WHERE IDBATCH = " & m_lngId,
            "INSERT INTO VIR_TMP (VPNAME,VIR_TYPE,IDBATCH,IDCAT,BANKEMET,DONORDRE,ACCT_FROM,PAYE) VALUES ('" & e & "',2," & m_lngId & "," & m_lngId & ",'B1','D2','A1','P1')")
        Assert.True(imp.Enrichment("vdom", m_lngId, "0", "", "0", "1", ""))
        ' The model for uncategorised orders has no category: its other fields still fill them.
        Sql("INSERT INTO VIR_TEMPLATE (VPNAME,VIR_TYPE,AS_IMPORT,TEMPLATE_NAME,REFERENCE) VALUES ('" & e & "',2,1,'M2','NOCAT')",
            "INSERT INTO VIR_TMP (VPNAME,VIR_TYPE,IDBATCH,BANKEMET) VALUES ('" & e & "',2," & m_lngId & ",'B1')")
        imp.Enrichment("vdom", m_lngId, "1", "M2", "0", "0", "")
        Assert.Equal("NOCAT", Sql("SELECT REFERENCE FROM VIR_TMP WHERE IDCAT IS NULL AND IDBATCH = " & m_lngId))
    End Sub

    <Fact>
    Public Sub CheckErrCountsThePaymentsOfARejectFile()
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""UTF-8""?><root origin_application=""XBE""><payment><id>1</id></payment><payment><id>2</id></payment></root>")
        Assert.Equal(2, NewHost(m_strEntity).IMPORTATION().CheckErr(file))
    End Sub

    <Fact>
    Public Sub CutOffTimeJobsMoveExecutionAndValueDatesOffTheBanksClosedDays()
        Dim e As String = m_strEntity
        Sql("INSERT INTO GESTION_DATE (VPNAME,CTRL_CAL_VIR,CTRL_COT_VIR,CTRL_CAL_OPA,DATE_ANT_OPA,DATE_EGA_OPA,CTRL_DATE_VAL_VIR) VALUES ('" & e & "',1,0,0,0,0,1)",
            "INSERT INTO ENTITE (VPNAME,TYPE_PARTENAIRE,CAL) VALUES ('B" & e & "',1,'C" & e & "')",
            "INSERT INTO CAL (NOM_CALENDRIER,ANNEE,CHOME_LUNDI,CHOME_MARDI,CHOME_MERCREDI,CHOME_JEUDI,CHOME_VENDREDI,CHOME_SAMEDI,CHOME_DIMANCHE," &
            "HR_DEBUT_LUNDI,HR_FIN_LUNDI,HR_DEBUT_MARDI,HR_FIN_MARDI,HR_DEBUT_MERCREDI,HR_FIN_MERCREDI,HR_DEBUT_JEUDI,HR_FIN_JEUDI,HR_DEBUT_VENDREDI,HR_FIN_VENDREDI," &
            "HR_DEBUT_SAMEDI,HR_FIN_SAMEDI,HR_DEBUT_DIMANCHE,HR_FIN_DIMANCHE) VALUES ('C" & e & "',2030,0,0,0,0,0,1,1" & String.Concat(Enumerable.Repeat(",{fn now()}", 14)) & ")",
            "INSERT INTO CAT_TRANS_PAY (IDCAT,VPNAME,TYPETRANS,LIBELLE) VALUES (" & m_lngId & ",'" & e & "',2,'Suppliers')",
            "INSERT INTO CAT_CONDITION (VPNAME,IDCAT,BANQUE,TYPE,NB_JOURS) VALUES ('" & e & "'," & m_lngId & ",'B" & e & "',1,1)",
            "INSERT INTO VIR_TMP (VPNAME,VIR_TYPE,IDBATCH,IDCAT,AMOUNT,CURRENCY_AMOUNT,BANKEMET,OP_DATE) VALUES ('" & e & "',2," & m_lngId & "," & m_lngId & ",10,'EUR','B" & e & "','2030-02-23')")
        ' Saturdays 2, 9 and 16 February 2030; the first is in a batch, its value date a Monday.
        Dim ids(2) As String
        For i As Integer = 0 To 2
            ids(i) = Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,IDBATCH,IDCAT,AMOUNT,CURRENCY_AMOUNT,BANKEMET,OP_DATE,VAL_DATE) VALUES ('" & e & "',2,1," &
                         If(i = 0, m_lngId.ToString(), "NULL") & "," & m_lngId & ",10,'EUR','B" & e & "','2030-02-" & (2 + 7 * i).ToString("00") & "','2030-02-04')")
        Next
        Dim cot As Object = NewHost(m_strEntity).CUTOFFTIME()
        Assert.True(cot.CalculDateExecutionBatch(m_lngId))
        Assert.True(cot.CalculDateExecutionVir(ids(1)))
        Assert.True(cot.CalculDateExecutionVirByWhere("VIR.IDTRSVIR = " & ids(2)))
        Assert.True(cot.CalculDateExecutionVirTmpByWhere("VIR_TMP.IDBATCH = " & m_lngId))
        ' One working day back from Monday the 4th, over the week-end: Friday the 1st.
        Assert.True(cot.CalculDateValeurVir(ids(0)))
        Assert.Equal("2030-02-04|2030-02-11|2030-02-18|2030-02-01", Sql("SELECT CONCAT_WS('|',MIN(DATE(OP_DATE)),MIN(CASE WHEN IDTRSVIR = " & ids(1) & " THEN DATE(OP_DATE) END)," &
                                                                        "MAX(DATE(OP_DATE)),MIN(DATE(VAL_DATE))) FROM VIR WHERE VPNAME = '" & e & "'"))
        Assert.Equal("2030-02-25", Sql("SELECT CAST(DATE(OP_DATE) AS CHAR) FROM VIR_TMP WHERE IDBATCH = " & m_lngId))
        Assert.Equal("2030-02-11", Sql("SELECT CAST(DATE(OP_DATE) AS CHAR) FROM STATUS_VIR WHERE IDCAUSE = 1 AND IDTRSVIR = " & ids(1)))

        ' With a pool of one connection, each full calculation gives its connection back.
        Dim onePool As Object = OnePoolHost(e, "CalculCutOffTimeFull")
        Dim d As Object
        For l_i As Integer = 1 To 2
            d = New Date(2030, 2, 2)
            Assert.True(onePool.CUTOFFTIME().CalculCutOffTimeFull(2, 0, d, "B" & e, "C" & e, "EUR", ""))
            Assert.Equal(New Date(2030, 2, 4), d)
        Next
        ' From Saturday: back to Friday, then one working day: Thursday.
        d = New Date(2030, 2, 2)
        Assert.True(cot.CalculDateValeur(d, m_lngId, "B" & e))
        Assert.Equal(New Date(2030, 1, 31), d)
        ' The operation date as text: 02/02/2030 reads the same day first or month first, whatever the locale.
        d = "02/02/2030"
        Assert.True(cot.CalculCutOffTime(2, 0, d, "B" & e, "EUR"))
        Assert.Equal(New Date(2030, 2, 4), d)
        ' Without the value date control, the calendar control still moves a pending transfer of Saturday 2 March.
        Dim idTmp As String = Sql("UPDATE GESTION_DATE SET CTRL_DATE_VAL_VIR = 0 WHERE VPNAME = '" & e & "'",
                                  "INSERT INTO VIR_TMP (VPNAME,VIR_TYPE,IDCAT,AMOUNT,CURRENCY_AMOUNT,BANKEMET,OP_DATE) VALUES ('" & e & "',2," & m_lngId & ",10,'EUR','B" & e & "','2030-03-02')")
        Assert.True(cot.CalculDateExecutionVirTmpByWhere("VIR_TMP.IDTRSVIR = " & idTmp))
        Assert.Equal("2030-03-04", Sql("SELECT CAST(DATE(OP_DATE) AS CHAR) FROM VIR_TMP WHERE IDTRSVIR = " & idTmp))
    End Sub

    <Fact>
    Public Sub CounterpartNamesOfAnEntityComeFromItsCentralPayer()
        Sql("INSERT INTO ENTITE (VPNAME,NAME_CP) VALUES ('" & m_strEntity & "','P" & m_strEntity & "')",
            "INSERT INTO ENTITE (VPNAME,NOM,IS_CP) VALUES ('P" & m_strEntity & "','Central payer',1)")
        Dim host As Object = NewHost(m_strEntity)
        host.CPType = 2
        Dim orderpay As Object = host.ORDERPAY()
        Assert.Equal("P" & m_strEntity, orderpay.CPEntityName(m_strEntity))
        Assert.Equal("Central payer", orderpay.CPFullEntityName(m_strEntity))
    End Sub

End Class
