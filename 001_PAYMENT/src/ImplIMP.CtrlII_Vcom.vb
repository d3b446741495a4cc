Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Xml
Imports System.Text
Imports System.Globalization
Imports System.Runtime.InteropServices

Partial Public Class ImplIMP
    Inherits BASE

    ''' <summary>
    ''' Validates one imported record of transfer type 4, held as column-name/value pairs in
    ''' p_hashVal, against reference tables and profile options, then writes it to VIR and its
    ''' invoice lines to FACT_VIRCOM. Checks run in a fixed order. The first failure writes a
    ''' rejection through m_GenXmlRptRejet to p_hwdRjFile, sets p_blnSuccess False and exits.
    ''' Several checks rewrite p_hashVal entries in place. Every key still present, except a few
    ''' excluded ones, becomes a VIR column, so entries added here also end up in the insert. p_oCmd
    ''' carries every statement.
    ''' </summary>
    Private Sub m_CtrlII_vcom(ByRef p_hashType As System.Collections.Hashtable, _
                          ByRef p_hashVal As System.Collections.Hashtable, _
                          ByRef p_oCmd As ADODB.Command, _
                          ByRef p_blnSuccess As Boolean, _
                          ByRef p_hwdRjFile As StreamWriter, _
                          ByRef p_hwdRptFile As StreamWriter, _
                          ByVal p_i As Integer, _
                          ByVal p_lngIdBatch As Long)


        ' sbInsCol and sbInsVal collect the column list and the matching value list of the VIR
        ' insert. Both grow in the same loop pass, so the Nth column always lines up with the Nth
        ' value.
        Dim sbInsCol As New System.Text.StringBuilder("", 4096)
        Dim sbInsVal As New System.Text.StringBuilder("", 4096)
        ' sbRequest is reused for every SQL statement in the method and is emptied with Remove
        ' after each execution; otherwise the next Append would add to leftover text.
        Dim sbRequest As New System.Text.StringBuilder("", 4096)
        Dim strMsg As String = ""
        ' oRs is reused for each query. Normal paths close it and set it to Nothing, and the
        ' Finally block frees whatever is still open when a rejection exits early.
        Dim oRs As ADODB.Recordset = Nothing
        ' Receives the number of staged invoice rows, which NBR_FACTURE must match.
        Dim lngTmp As Integer
        Dim oControl As System.Collections.Hashtable
        Dim blnCheckOk As Boolean = False
        Dim strProfilName As String = Nothing
        Dim strBenefBankCountry As String = Nothing
        Dim strPayerBankCountry As String = Nothing
        Dim strCodeBankCountry As String = Nothing
        Dim strLibBank As String = Nothing
        ' Maximum beneficiary label length, read from the profile option Vcthpnamemaxlength with
        ' 35 as default. It is also the parameter shown in IDS_BENEF_LABEL_LEN rejections.
        Dim lngBenefNameMaxLen As Integer = 0
        ' Despite its name, this holds the MAJAUTBENEF import option. Zero means the beneficiary
        ' must already exist in BENEF; any other value hands beneficiary handling to
        ' m_CtrlIIBenefFromVirImp.
        Dim lngBenefNonResident As Integer = 0
        ' Non-resident flag of the ordering party. It comes first from DONORDRE and is replaced by
        ' the PAYEUR lookup when the on-behalf-of option is on. Its string form is compared with
        ' strBenefNonResident in the economic-reason and country checks.
        Dim lngPayorNonResident As Integer = 0
        Dim strBenefNonResident As String = Nothing
        Dim strPayorNonResident As String = Nothing
        Dim aUsedControls(0 To 12) As Boolean
        Dim lngSizeO As Integer
        Dim lngSize As Integer
        ' Holds the profile option vctype (default 0). A value of 0 enables the domestic-country
        ' check between debit and beneficiary banks; 1 makes every invoice line carry and validate
        ' its own currency.
        Dim lngSize2 As Integer
        Dim lngSize3 As Integer
        ' Counts the invoice rows read so far. It is the index into astrRequestFact and, plus one,
        ' the NUMLIGFACT line number written for each invoice.
        Dim lngCountFact As Integer
        Dim strSignInvCharge As String = Nothing
        Dim strCurrencyAmountFact As String = Nothing
        Dim strUrlDoc As String = Nothing
        ' Buffers one INSERT statement per invoice, so none is executed until every invoice row of
        ' the record has passed its checks.
        Dim astrRequestFact As String() = Nothing
        Dim enuHash As System.Collections.IDictionaryEnumerator = Nothing
        Dim lngFactNum As Integer
        Dim lngFact2Num As Integer
        Dim lngFact3Num As Integer
        ' Decimal running balance of invoice paid amounts: added for sign "1", subtracted for any
        ' other sign, and compared with AMOUNT after the loop.
        Dim lngSolde As Decimal = 0
        Dim strTypeFactTmp As String
        Dim strSignFactTmp As String
        Dim strTypeXmlFactTmp As String
        Dim strDateSaisFactTmp As String
        Dim strDateEchFactTmp As String
        Dim strMtPayeFactTmp As String
        Dim strMtFactFactTmp As String
        Dim strAmountGapFactTmp As String
        Dim strJustifsFactTmp As String
        ' Stays True unless some invoice currency differs from the record's CURRENCY_AMOUNT. When
        ' False, the final balance check against AMOUNT is skipped.
        Dim bCurMatched As Boolean = True

        Try

            ' VIR_TYPE must be present and equal to "4"; an empty value and a different value
            ' produce different rejection codes. Every key read with p_hashVal(...).ToString must
            ' exist in the hashtable: a missing key yields Nothing, ToString throws, and the
            ' record ends in the outer Catch as a COM exception instead of a rejection.
            strMsg = p_hashVal("VIR_TYPE").ToString
            If String.IsNullOrEmpty(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSA", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If

            ' The comparison is on exact text, so values such as "04" or " 4" are rejected as a
            ' wrong type.
            If String.Compare(strMsg, "4") <> 0 Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSAC", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            ' A DBNull value converts to an empty string through ToString, so this replaces it
            ' with a real empty string before the parse below.
            If String.IsNullOrEmpty(p_hashVal("IDCAT").ToString) Then p_hashVal("IDCAT") = ""
            'Check IDCAT
            Dim lngIdCat As Long
            ' The category must parse as an invariant-culture integer after trimming. "12 "
            ' passes; "" or "12a" are rejected. Only the parsed number, not the raw text, goes
            ' into the SQL below.
            If Not Long.TryParse(p_hashVal("IDCAT").ToString.Trim, NumberStyles.Integer, CultureInfo.InvariantCulture, lngIdCat) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            ' The category must exist for transaction type 4 in the current entity and must not
            ' appear in AUTOACCTRANS for the current user. An empty result uses the same rejection
            ' code as an unparsable category, so the report does not tell the two apart.
            sbRequest.Append("Select IDCAT from CAT_TRANS_PAY where TYPETRANS=4 and IDCAT= ")
            sbRequest.Append(lngIdCat.ToString(CultureInfo.InvariantCulture))
            sbRequest.Append(" and VPNAME ='")
            sbRequest.Append(Me.Entity_Name)
            sbRequest.Append("' and IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
            sbRequest.Append(Me.User_Name)
            sbRequest.Append("')")
            ' Every lookup follows this pattern: a database error becomes an IDS_ERREUR_DE_R
            ' rejection carrying the exception message, and the method exits without reaching the
            ' remaining checks.
            Try
                p_oCmd.CommandText = sbRequest.ToString
                oRs = p_oCmd.Execute()
                sbRequest.Remove(0, sbRequest.Length)
            Catch ex As Exception
                oRs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End Try
            ' No row means the category is unknown, belongs to another entity or is blocked for
            ' this user.
            If oRs.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            oRs.Close()
            oRs = Nothing

            ' The issuing bank BANKEMET is mandatory and must name an ENTITE row whose
            ' TYPE_PARTENAIRE is 1. Apostrophes are doubled so the value stays inside its SQL
            ' quotes. The same value later selects the profile and, by default, must equal the
            ' debit account's bank label.
            strMsg = p_hashVal("BANKEMET").ToString

            If Not String.IsNullOrEmpty(strMsg) Then
                sbRequest.Append("Select VPNAME from ENTITE where VPNAME = '")
                sbRequest.Append(strMsg.Replace("'", "''").Trim)
                '***************************************************************
                'Bug ID : FDO-Q076651
                'Subject : Compte Crediteur est un Compte Interne
                '20/07/2015 00:52
                '***************************************************************
                sbRequest.Append("' and TYPE_PARTENAIRE = 1")
                Try
                    p_oCmd.CommandText = sbRequest.ToString
                    oRs = p_oCmd.Execute()
                    sbRequest.Remove(0, sbRequest.Length)
                Catch ex As Exception
                    oRs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                If oRs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMET", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                oRs.Close()
                oRs = Nothing
            Else
                ' The missing-bank code differs from the unknown-bank code above, so the report
                ' tells an empty BANKEMET from an unknown one.
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMETT", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If

            ' The ordering party DONORDRE is mandatory and must have a SIGN_ENT row. Its
            ' NONRESIDENT value is kept as the payer's residency unless a separate PAYEUR is
            ' checked later.
            strMsg = p_hashVal("DONORDRE").ToString
            If Not String.IsNullOrEmpty(strMsg) Then
                sbRequest.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                sbRequest.Append(strMsg.Replace("'", "''").Trim)
                sbRequest.Append("'")
                Try
                    p_oCmd.CommandText = sbRequest.ToString
                    oRs = p_oCmd.Execute()
                    sbRequest.Remove(0, sbRequest.Length)
                Catch ex As Exception
                    oRs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                If oRs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DOR", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                ' CInt on a DBNull NONRESIDENT throws, which ends in the outer Catch rather than
                ' in a rejection.
                lngPayorNonResident = CInt(oRs.Fields("NONRESIDENT").Value)
                strPayorNonResident = lngPayorNonResident.ToString
                If String.IsNullOrEmpty(strPayorNonResident) Then strPayorNonResident = "0"
                oRs.Close()
                oRs = Nothing
            Else
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DORD", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If

            'Get ProFormName and IDprofil
            sbRequest.Append("Select IDPROFIL,PROFORMNAME from PROFIL_PAY where TYPETRANS=4 and VPNAME='")
            ' The profile is found by entity, by the issuing bank used as CODEAGENCE and by
            ' category. Its PROFORMNAME keys every GetValueProfilEx call after this point, and
            ' only the first row returned is used.
            sbRequest.Append(Me.Entity_Name)
            sbRequest.Append("' AND CODEAGENCE=N'")
            sbRequest.Append(p_hashVal("BANKEMET").ToString.Replace("'", "''").Trim)
            sbRequest.Append("' AND CATEGORIE=")
            sbRequest.Append(lngIdCat.ToString(CultureInfo.InvariantCulture))
            Try
                p_oCmd.CommandText = sbRequest.ToString
                oRs = p_oCmd.Execute()
                sbRequest.Remove(0, sbRequest.Length)
            Catch ex As Exception
                oRs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End Try
            ' Without a matching profile none of the option-driven checks below can be evaluated,
            ' so the record is rejected here.
            If oRs.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAS_DE_PROF", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            strProfilName = oRs.Fields("PROFORMNAME").Value.ToString
            ' Storing IDPROFIL in p_hashVal adds it to the VIR insert, which in turn requires
            ' p_hashType to hold a type for IDPROFIL.
            p_hashVal("IDPROFIL") = oRs.Fields("IDPROFIL").Value.ToString
            oRs.Close()
            oRs = Nothing
            ' vctype defaults to 0, which turns on the domestic-payment check and writes null
            ' invoice currencies.
            lngSize2 = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vctype", 0)
            lngBenefNameMaxLen = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "Vcthpnamemaxlength", 35)
            'Check Import options
            sbRequest.Append("Select MAJAUTBENEF,CONVRIBTIERS,DEDUCTCODEBIC,CODEBENEFONLY from OPT_IMPORT2 where VPNAME = '")
            sbRequest.Append(Me.Entity_Name)
            sbRequest.Append("' and IDCAT=")
            sbRequest.Append(lngIdCat.ToString(CultureInfo.InvariantCulture))
            Try
                p_oCmd.CommandText = sbRequest.ToString
                oRs = p_oCmd.Execute()
                sbRequest.Remove(0, sbRequest.Length)
            Catch ex As Exception
                oRs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End Try
            ' The four OPT_IMPORT2 options for this entity and category default to 0 when no row
            ' exists or when a column is empty. MAJAUTBENEF is converted without that empty test,
            ' so a null there throws into the outer Catch.
            Dim lngConvRIBTiers As Integer
            Dim lngDeductCodeBICTiers As Integer
            Dim lngCodeBenefOnly As Integer
            If Not (oRs.EOF) Then
                lngBenefNonResident = CInt(oRs.Fields("MAJAUTBENEF").Value)
                If String.IsNullOrEmpty(oRs.Fields("CONVRIBTIERS").Value.ToString) Then
                    lngConvRIBTiers = 0
                Else
                    lngConvRIBTiers = CInt(oRs.Fields("CONVRIBTIERS").Value)
                End If
                If String.IsNullOrEmpty(oRs.Fields("DEDUCTCODEBIC").Value.ToString) Then
                    lngDeductCodeBICTiers = 0
                Else
                    lngDeductCodeBICTiers = CInt(oRs.Fields("DEDUCTCODEBIC").Value)
                End If
                If String.IsNullOrEmpty(oRs.Fields("CODEBENEFONLY").Value.ToString) Then
                    lngCodeBenefOnly = 0
                Else
                    lngCodeBenefOnly = CInt(oRs.Fields("CODEBENEFONLY").Value)
                End If

            Else
                lngBenefNonResident = 0
                lngConvRIBTiers = 0
                lngDeductCodeBICTiers = 0
                lngCodeBenefOnly = 0
            End If
            oRs.Close()
            oRs = Nothing

            ' With MAJAUTBENEF at 0 the payee PAYE must already be a registered beneficiary of the
            ' entity. Its residency and bank country are then taken from BENEF for the later
            ' residency and domestic checks.
            If lngBenefNonResident = 0 Then
                'Check Beneficiary Name
                strMsg = p_hashVal("PAYE").ToString
                If String.IsNullOrEmpty(strMsg) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_NON_RE", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                sbRequest.Append("Select BENEF_NON_RESIDENT,BENEF_BANK_COUNTRY from BENEF where BENEF_NAME = '")
                sbRequest.Append(strMsg.Replace("'", "''").Trim)
                sbRequest.Append("' and VPNAME = '")
                sbRequest.Append(Me.Entity_Name)
                sbRequest.Append("'")
                Try
                    p_oCmd.CommandText = sbRequest.ToString
                    oRs = p_oCmd.Execute()
                    sbRequest.Remove(0, sbRequest.Length)
                Catch ex As Exception
                    oRs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                If oRs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_INEXIS", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                strBenefNonResident = oRs.Fields("BENEF_NON_RESIDENT").Value.ToString
                ' An empty residency becomes "0" so that CInt in the economic-reason and country
                ' checks has a number to convert.
                If String.IsNullOrEmpty(strBenefNonResident) Then strBenefNonResident = "0"
                strBenefBankCountry = oRs.Fields("BENEF_BANK_COUNTRY").Value.ToString
                oRs.Close()
                oRs = Nothing

                ' CODEBENEFONLY at 0 means the account details come from the BENEF_TMP row staged
                ' under this record's IDTRSVIR and must then match the registered beneficiary.
                ' Otherwise they come straight from the BENEF row of PAYE.
                If lngCodeBenefOnly = 0 Then
                    'Import RIB option checked
                    sbRequest.Append("SELECT BENEF_BIC_CODE,BENEF_RIB,BENEF_RIB_TYPE,BENEF_BANK_COUNTRY,BENEF_LABEL FROM BENEF_TMP WHERE IDTRSVIR = ")
                    ' IDTRSVIR is appended without quotes, so it must hold numeric text for the
                    ' query to run.
                    sbRequest.Append(p_hashVal("IDTRSVIR").ToString)

                    Try
                        p_oCmd.CommandText = sbRequest.ToString
                        oRs = p_oCmd.Execute()
                        sbRequest.Remove(0, sbRequest.Length)
                    Catch ex As Exception
                        oRs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End Try
                    ' A missing staging row leaves strMsg empty, which produces the
                    ' IDS_IDENTIFIANT_BA rejection after the recordset is closed.
                    If oRs.EOF Then
                        strMsg = ""
                    Else
                        strMsg = oRs.Fields("BENEF_RIB").Value.ToString
                        ' In SEPA mode the beneficiary bank country must be in the SEPA zone,
                        ' BENEF_RIB_TYPE must equal 1, and the BIC must be present with 8 or 11
                        ' characters; a 9- or 10-character BIC is rejected. The mode is read from
                        ' the profile again at every use, not cached.
                        If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "VcPAYMULmode", ""), "SEPA") = 0 Then
                            If Not (IsCountryInSEPAZone(oRs.Fields("BENEF_BANK_COUNTRY").Value.ToString)) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_ZONE_SEPA", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If CInt((oRs.Fields("BENEF_RIB_TYPE").Value)) <> 1 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_TYPE_IBAN", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If oRs.Fields("BENEF_BIC_CODE").Value Is DBNull.Value Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                If oRs.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 8 _
                                            AndAlso oRs.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 11 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vcom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' A label longer than the profile maximum is rejected with the limit as
                        ' parameter, for example 40 characters against the default 35. A null
                        ' label skips the test.
                        If (Not (oRs.Fields("BENEF_LABEL").Value Is DBNull.Value)) AndAlso oRs.Fields("BENEF_LABEL").Value.ToString.Length > lngBenefNameMaxLen Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", lngBenefNameMaxLen.ToString, p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    oRs.Close()
                    oRs = Nothing
                    ' An empty account identifier, whether from a missing staging row or an empty
                    ' BENEF_RIB, is rejected.
                    If String.IsNullOrEmpty(strMsg) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BA", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                    ' Confirms that the staged RIB is the one recorded in BENEF for the same
                    ' beneficiary name in this entity. The RIB is compared untrimmed while the
                    ' name is trimmed.
                    sbRequest.Append("Select BENEF_NAME from BENEF where BENEF_RIB=N'")
                    sbRequest.Append(strMsg.Replace("'", "''"))
                    sbRequest.Append("' and BENEF_NAME = '")
                    sbRequest.Append(p_hashVal("PAYE").ToString.Replace("'", "''").Trim)
                    sbRequest.Append("' and VPNAME = '")
                    sbRequest.Append(Me.Entity_Name)
                    sbRequest.Append("'")
                    Try
                        p_oCmd.CommandText = sbRequest.ToString
                        oRs = p_oCmd.Execute()
                        sbRequest.Remove(0, sbRequest.Length)
                    Catch ex As Exception
                        oRs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End Try
                    If oRs.EOF Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BAN", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    oRs.Close()
                    oRs = Nothing

                Else
                    ' Runs the same checks as the staged branch, but the RIB, country, type, BIC
                    ' and label are taken from the registered beneficiary itself. The name is not
                    ' trimmed here.
                    sbRequest.Append("SELECT BENEF_BIC_CODE,BENEF_RIB,BENEF_RIB_TYPE,BENEF_BANK_COUNTRY,BENEF_LABEL FROM BENEF WHERE BENEF_NAME = N'")
                    sbRequest.Append(p_hashVal("PAYE").ToString.Replace("'", "''"))
                    sbRequest.Append("' AND VPNAME = '")
                    sbRequest.Append(Me.Entity_Name)
                    sbRequest.Append("'")
                    Try
                        p_oCmd.CommandText = sbRequest.ToString
                        oRs = p_oCmd.Execute()
                        sbRequest.Remove(0, sbRequest.Length)
                    Catch ex As Exception
                        oRs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End Try
                    If oRs.EOF Then
                        strMsg = ""
                    Else
                        strMsg = oRs.Fields("BENEF_RIB").Value.ToString
                        If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "VcPAYMULmode", ""), "SEPA") = 0 Then
                            If Not (IsCountryInSEPAZone(oRs.Fields("BENEF_BANK_COUNTRY").Value.ToString)) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_ZONE_SEPA", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If CInt((oRs.Fields("BENEF_RIB_TYPE").Value)) <> 1 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_TYPE_IBAN", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If oRs.Fields("BENEF_BIC_CODE").Value Is DBNull.Value Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                If oRs.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 8 _
                                            AndAlso oRs.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 11 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vcom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            End If
                        End If

                        If (Not (oRs.Fields("BENEF_LABEL").Value Is DBNull.Value)) AndAlso oRs.Fields("BENEF_LABEL").Value.ToString.Length > lngBenefNameMaxLen Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", lngBenefNameMaxLen.ToString, p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    End If
                    oRs.Close()
                    oRs = Nothing
                    If String.IsNullOrEmpty(strMsg) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BA", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If

            Else
                ' Beneficiary handling is delegated here. blnCheckOk starts False, and a True
                ' value after the call is treated as a failure, with no rejection written at this
                ' level.
                m_CtrlIIBenefFromVirImp(p_hashVal, blnCheckOk, p_oCmd, p_i, lngConvRIBTiers, lngDeductCodeBICTiers, p_hwdRjFile, "vcom", strBenefNonResident, p_hwdRptFile, _
                               strBenefBankCountry, lngBenefNameMaxLen)
                If blnCheckOk Then
                    p_blnSuccess = False
                    Exit Sub
                End If

                ' In SEPA mode the BENEF row of PAYE is re-read for the SEPA country, RIB type and
                ' BIC checks. When no row exists these checks are skipped rather than rejected.
                If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "VcPAYMULmode", ""), "SEPA") = 0 Then
                    sbRequest.Append("Select BENEF_BANK_COUNTRY, BENEF_RIB_TYPE, BENEF_BIC_CODE, BENEF_RIB FROM BENEF WHERE BENEF_NAME = N'")
                    sbRequest.Append(p_hashVal("PAYE").ToString.Replace("'", "''"))
                    sbRequest.Append("' AND VPNAME = '")
                    sbRequest.Append(Me.Entity_Name)
                    sbRequest.Append("'")
                    Try
                        p_oCmd.CommandText = sbRequest.ToString
                        oRs = p_oCmd.Execute()
                        sbRequest.Remove(0, sbRequest.Length)
                    Catch ex As Exception
                        oRs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End Try

                    If Not (oRs.EOF) Then
                        If Not (IsCountryInSEPAZone(oRs.Fields("BENEF_BANK_COUNTRY").Value.ToString)) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_ZONE_SEPA", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                        If CInt((oRs.Fields("BENEF_RIB_TYPE").Value)) <> 1 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_TYPE_IBAN", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                        If oRs.Fields("BENEF_BIC_CODE").Value Is DBNull.Value Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            If oRs.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 8 _
                                        AndAlso oRs.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 11 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    End If
                    oRs.Close()
                    oRs = Nothing
                End If
            End If

            'Check Payee Group
            strMsg = p_hashVal("PAYEE_GROUP").ToString
            ' The payee group is optional. When given, it must exist for the entity under that
            ' label and must not be blocked for the current user in AUTOACCBENE; the beneficiary
            ' PAYE is then added to the group.
            If Not (String.IsNullOrEmpty(strMsg)) Then
                sbRequest.Append("Select IDGRP from GRP_BENEF where LIBELLE =N'")
                sbRequest.Append(strMsg.Replace("'", "''").Trim)
                sbRequest.Append("' and VPNAME='")
                sbRequest.Append(Me.Entity_Name)
                sbRequest.Append("' and IDGRP not in (select IDGRP from AUTOACCBENE where VUNAME='")
                sbRequest.Append(Me.User_Name)
                sbRequest.Append("')")
                Try
                    p_oCmd.CommandText = sbRequest.ToString
                    oRs = p_oCmd.Execute
                    sbRequest.Remove(0, sbRequest.Length)
                Catch ex As Exception
                    oRs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                If oRs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_GROUPE_DE_BE", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If

                'Insert the Beneficiary into the group
                sbRequest.Append("insert into GRP_BENEF_LIST (IDGRP,VPNAME,BENEF_NAME) values (")
                sbRequest.Append(oRs.Fields("IDGRP").Value.ToString)
                sbRequest.Append(", '")
                sbRequest.Append(Me.Entity_Name)
                sbRequest.Append("',N'")
                sbRequest.Append(p_hashVal("PAYE").ToString.Replace("'", "''"))
                sbRequest.Append("' )")
                ' Any error from the membership insert is swallowed and the record continues.
                ' sbRequest is also emptied in the Catch because the normal clearing line was
                ' skipped, and the next statement would otherwise append to it.
                Try
                    p_oCmd.CommandText = sbRequest.ToString
                    p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    sbRequest.Remove(0, sbRequest.Length)
                Catch ex As Exception
                    sbRequest.Remove(0, sbRequest.Length)
                End Try
                ' The group recordset stays open during the insert because IDGRP is read from it;
                ' it is closed only now.
                oRs.Close()
                oRs = Nothing
            End If

            'Check Payer
            If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vconbehalfof", "NO"), "YES") = 0 Then

                ' With vconbehalfof set to YES, a non-empty PAYEUR must be a SIGN_ENT entity, and
                ' its residency replaces the one from DONORDRE. An empty PAYEUR, or the option
                ' off, makes PAYEUR a copy of DONORDRE, so the debit account lookup below always
                ' has a payer.
                strMsg = p_hashVal("PAYEUR").ToString
                If Not String.IsNullOrEmpty(strMsg) Then
                    sbRequest.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                    sbRequest.Append(strMsg.Replace("'", "''").Trim)
                    sbRequest.Append("'")
                    Try
                        p_oCmd.CommandText = sbRequest.ToString
                        oRs = p_oCmd.Execute()
                        sbRequest.Remove(0, sbRequest.Length)
                    Catch ex As Exception
                        oRs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End Try

                    If oRs.EOF Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYEUR_INEX", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    lngPayorNonResident = CInt(oRs.Fields("NONRESIDENT").Value)
                    strPayorNonResident = lngPayorNonResident.ToString
                    If String.IsNullOrEmpty(strPayorNonResident) Then strPayorNonResident = "0"
                    oRs.Close()
                    oRs = Nothing
                Else
                    p_hashVal("PAYEUR") = p_hashVal("DONORDRE").ToString
                End If
            Else
                p_hashVal("PAYEUR") = p_hashVal("DONORDRE").ToString
            End If

            'Set & check Account
            sbRequest.Append("Select AGENCE.IDBIC,AGENCE.CODEPAYS,COMPTE,LIBBANK,TYPE_CPTE.TYPE_TRANSACTION,CPTE.FORMAT_COMPTE,CPTE.COMPTE" & _
                             " from CPTE,TYPE_CPTE,AGENCE where TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE and VPNAME = '")
            ' The debit account must belong to PAYEUR and match ACCT_FROM either as COMPTE
            ' (untrimmed) or as CRITERE_ECLATEMENT (trimmed). The joins add the agency BIC and
            ' country, the bank label, and the account type and format.
            sbRequest.Append(p_hashVal("PAYEUR").ToString.Replace("'", "''"))
            sbRequest.Append("' and (COMPTE=N'")
            sbRequest.Append(p_hashVal("ACCT_FROM").ToString.Replace("'", "''"))
            sbRequest.Append("' OR CRITERE_ECLATEMENT=N'")
            sbRequest.Append(p_hashVal("ACCT_FROM").ToString.Replace("'", "''").Trim)
            sbRequest.Append("')")
            Try
                p_oCmd.CommandText = sbRequest.ToString
                oRs = p_oCmd.Execute()
                sbRequest.Remove(0, sbRequest.Length)
            Catch ex As Exception
                oRs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End Try

            If oRs.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_A_DEBIT", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            ' ACCT_FROM is replaced by the matched COMPTE. A record that named its account through
            ' CRITERE_ECLATEMENT therefore carries the real account number into the fee-account
            ' default, the VIR insert and m_UpdateStatus.
            p_hashVal("ACCT_FROM") = oRs.Fields("COMPTE").Value.ToString.Trim
            ' Only TYPE_TRANSACTION values 2 and 3 are accepted for the debit account.
            If CInt((oRs.Fields("TYPE_TRANSACTION").Value)) <> 2 And CInt((oRs.Fields("TYPE_TRANSACTION").Value)) <> 3 Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            strLibBank = oRs.Fields("LIBBANK").Value.ToString.Trim
            strCodeBankCountry = oRs.Fields("CODEPAYS").Value.ToString.Trim
            ' In SEPA mode the debit bank country must be in the SEPA zone, FORMAT_COMPTE must be
            ' 2, and the agency BIC must have 8 or 11 characters after trimming; the beneficiary
            ' BIC tests above do not trim.
            If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "VcPAYMULmode", ""), "SEPA") = 0 Then
                If Not (IsCountryInSEPAZone(strCodeBankCountry)) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_ZONE_SEPA", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                If CInt((oRs.Fields("FORMAT_COMPTE").Value)) <> 2 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE_IBAN", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                If oRs.Fields("IDBIC").Value Is DBNull.Value Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_AG_CPTE_DEB", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    If oRs.Fields("IDBIC").Value.ToString.Trim.Length <> 8 AndAlso oRs.Fields("IDBIC").Value.ToString.Trim.Length <> 11 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_AG_CPTE_DEB", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            End If
            oRs.Close()
            oRs = Nothing
            ' With Vcalldebitaccount at its default NO, the debit account's bank label must equal
            ' the trimmed BANKEMET exactly, case included. Any other setting skips this test.
            If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "Vcalldebitaccount", "NO"), "NO") = 0 Then
                If String.Compare(strLibBank, p_hashVal("BANKEMET").ToString.Trim) <> 0 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DEBITER_NOT_IN_THE_BANK", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If

            ' With vctype 0, a debit bank country different from the beneficiary bank country is
            ' accepted only when IsDomesticPayment allows the pair under the
            ' VcDebitedCreditedAccountCountryRules profile rules. Equal codes pass without that
            ' call.
            If lngSize2 = 0 Then
                If String.Compare(strCodeBankCountry.Trim, strBenefBankCountry.Trim) <> 0 Then
                    If Not IsDomesticPayment(strCodeBankCountry, strBenefBankCountry, GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "VcDebitedCreditedAccountCountryRules", "")) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_CARACTERE_DOMESTIQUE_NON_RESPECTE", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            End If

            ' With vcbeneficiary YES, an empty BENEF_NAME is filled from BENEF_LABEL cut to a
            ' fixed 35 characters (not the profile maximum), then from PAYE if still empty; a
            ' 50-character label gives its first 35. The resulting name must be a beneficiary of
            ' the entity.
            If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcbeneficiary", "NO"), "YES") = 0 Then
                If String.IsNullOrEmpty(p_hashVal("BENEF_NAME").ToString) Then
                    If p_hashVal("BENEF_LABEL").ToString.Length <= 35 Then
                        p_hashVal("BENEF_NAME") = p_hashVal("BENEF_LABEL").ToString
                    Else
                        p_hashVal("BENEF_NAME") = (p_hashVal("BENEF_LABEL").ToString).Substring(0, 35)
                    End If
                End If
                If String.IsNullOrEmpty(p_hashVal("BENEF_NAME").ToString) Then
                    p_hashVal("BENEF_NAME") = p_hashVal("PAYE").ToString
                End If

                sbRequest.Append("Select BENEF_NON_RESIDENT,BENEF_LABEL from BENEF where BENEF_NAME = N'")
                sbRequest.Append(p_hashVal("BENEF_NAME").ToString.Replace("'", "''").Trim)
                sbRequest.Append("' and VPNAME = '")
                sbRequest.Append(Me.Entity_Name)
                sbRequest.Append("'")
                Try
                    p_oCmd.CommandText = sbRequest.ToString
                    oRs = p_oCmd.Execute()
                    sbRequest.Remove(0, sbRequest.Length)
                Catch ex As Exception
                    oRs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                If oRs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_TIERS_INEXISTANT", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                ' A null label converts to an empty string here and so passes the length test.
                If (oRs.Fields("BENEF_LABEL").Value.ToString.Length > lngBenefNameMaxLen) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", lngBenefNameMaxLen.ToString, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                oRs.Close()
                oRs = Nothing
            Else
                ' Without the option, BENEF_NAME simply copies PAYE, whatever was imported for it.
                p_hashVal("BENEF_NAME") = p_hashVal("PAYE").ToString
            End If

            'Check Reference
            strMsg = p_hashVal("REFERENCE").ToString
            ' vcreference defaults to 16, and a positive limit makes REFERENCE mandatory. With a
            ' limit of 0, an empty reference is accepted and any non-empty one fails the length
            ' test. With limit 16, a 20-character reference gives IDS_LONGUEUR_RE with "16".
            lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcreference", 16)
            If lngSize > 0 And String.IsNullOrEmpty(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_N", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            If strMsg.Length > lngSize Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_RE", lngSize.ToString, p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If

            'Check Amount
            strMsg = p_hashVal("AMOUNT").ToString
            ' The amount must be present and numeric. It is then round-tripped through CDbl in the
            ' current culture, so the length limit applies to the normalised text: "001500.50"
            ' becomes "1500.5" (6 characters) where the decimal separator is a point. vcamount
            ' defaults to 0, which rejects every amount, so the profile has to set it. The
            ' original AMOUNT text stays in p_hashVal.
            lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcamount", 0)
            If String.IsNullOrEmpty(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            If Not IsNumeric(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            strMsg = CDbl(strMsg).ToString
            If strMsg.Length > lngSize Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MO", lngSize.ToString, p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            ' IsValidAmount is applied to the normalised text, not to the original input.
            If Not IsValidAmount(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If

            'Check Currency Amount
            strMsg = p_hashVal("CURRENCY_AMOUNT").ToString
            ' The currency is mandatory and must pass IsCurrencyCode. In SEPA mode it must be
            ' exactly "EUR".
            If String.IsNullOrEmpty(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEVISE_NON_", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            If Not IsCurrencyCode(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DEVISE_", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "VcPAYMULmode", ""), "SEPA") = 0 Then
                If String.Compare(strMsg, "EUR") <> 0 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CURRENCY_AMOUNT_SEPA", "", p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If

            'Check date op
            strMsg = p_hashVal("OP_DATE").ToString
            ' OP_DATE must be present and valid. VAL_DATE below has no emptiness test, so whether
            ' an empty value date passes depends on IsValidDate alone.
            If String.IsNullOrEmpty(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_DEXECUTION", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            If Not IsValidDate(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If

            'Check val_date
            strMsg = p_hashVal("VAL_DATE").ToString
            If Not IsValidDate(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_VALDATE", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If

            'Check Fees
            strMsg = p_hashVal("IMP_FRAIS").ToString
            ' With vcfees YES, IMP_FRAIS is mandatory: "1" and "2" require vcfeespayor, "3"
            ' requires vcfeesshare, and anything else is rejected. With fees off, IMP_FRAIS must
            ' be empty and is set to "0" for the insert.
            Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcfees", "NO")
                Case "YES"
                    If String.IsNullOrEmpty(strMsg) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DE", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        Select Case strMsg
                            Case "1"
                                If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcfeespayor", "NO"), "NO") = 0 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vcom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case "2"
                                If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcfeespayor", "NO"), "NO") = 0 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vcom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case "3"
                                If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcfeesshare", "NO"), "NO") = 0 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vcom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case Else
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                        End Select
                    End If
                Case Else
                    If Not String.IsNullOrEmpty(strMsg) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES_", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        p_hashVal("IMP_FRAIS") = "0"
                    End If
            End Select

            'Check Account Fees
            strMsg = p_hashVal("FRAIS_ACCOUNT").ToString
            ' Only fee modes "1" and "3" use a fee account: an empty one defaults to the resolved
            ' debit account, and a given one must be an account of PAYEUR. For any other mode,
            ' including "2" and the "0" set above, FRAIS_ACCOUNT must be empty.
            Select Case p_hashVal("IMP_FRAIS").ToString
                Case "1", "3"
                    If String.IsNullOrEmpty(strMsg) Then
                        p_hashVal("FRAIS_ACCOUNT") = p_hashVal("ACCT_FROM").ToString
                    Else
                        sbRequest.Append("Select COMPTE from CPTE where VPNAME = '")
                        sbRequest.Append(p_hashVal("PAYEUR").ToString.Replace("'", "''"))
                        sbRequest.Append("' and COMPTE=N'")
                        sbRequest.Append(strMsg.Replace("'", "''"))
                        sbRequest.Append("'")
                        Try
                            p_oCmd.CommandText = sbRequest.ToString
                            oRs = p_oCmd.Execute()
                            sbRequest.Remove(0, sbRequest.Length)
                        Catch ex As Exception
                            oRs = Nothing
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End Try
                        If oRs.EOF Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DE_FRAI", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                        oRs.Close()
                        oRs = Nothing
                    End If
                Case Else
                    If Not String.IsNullOrEmpty(p_hashVal("FRAIS_ACCOUNT").ToString) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DE_FRAIS", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
            End Select

            'Check Payment Mode
            Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcpaymentmode", "NO")
                ' With vcpaymentmode YES, REG_MODE is mandatory, and only "1" (allowed by
                ' vcpaymentmodest) and "5" (allowed by vcpaymentmodelchq) can pass. With the
                ' option off, REG_MODE is forced to "0" whatever was imported.
                Case "YES"
                    strMsg = p_hashVal("REG_MODE").ToString
                    If String.IsNullOrEmpty(strMsg) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGL", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        Select Case strMsg
                            Case "1"
                                If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcpaymentmodest", "NO"), "NO") = 0 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vcom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case "5"
                                If String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcpaymentmodelchq", "NO"), "NO") = 0 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vcom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case Else
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                        End Select
                    End If
                Case Else
                    p_hashVal("REG_MODE") = "0"
            End Select

            'Check BENEF_LETCHQ
            strMsg = p_hashVal("BENEF_LETCHQ").ToString
            ' BENEF_LETCHQ is optional but bounded by vcbenefletchq, whose default 0 rejects any
            ' non-empty value.
            lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcbenefletchq", 0)
            If Not (String.IsNullOrEmpty(strMsg)) AndAlso strMsg.Length > lngSize Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_DU", lngSize.ToString, p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If

            'Check number of invoices
            p_oCmd.CommandText = "SELECT count(*) AS CN FROM FACT_VIRCOM_TMP WHERE IDTRSVIR = " + p_hashVal("IDTRSVIR").ToString
            ' The staged invoice count query has no Try of its own, so a database error here ends
            ' in the outer Catch rather than in a rejection.
            oRs = p_oCmd.Execute()
            lngTmp = CInt(oRs.Fields("CN").Value)
            oRs.Close()
            oRs = Nothing
            'Check Number of invoice
            strMsg = p_hashVal("NBR_FACTURE").ToString
            ' NBR_FACTURE must be present, pass IsValidNumber and equal the staged row count; "3"
            ' with two staged rows is rejected. A value of "0" with no rows passes here but is
            ' rejected later when the invoice rows are read.
            If String.IsNullOrEmpty(strMsg) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NOMBRE_DE_FAC", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            If Not (IsValidNumber(strMsg)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NOMBRE_DE_FACT", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            If CInt(strMsg) <> lngTmp Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NOMBRE_DE_FACTU", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If

            'Check Ecomotif
            Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcecoreason", "NO")
                ' With vcecoreason YES the economic reason matters only when payer and beneficiary
                ' residencies differ. An optional ECO_MOTIF is then checked with IsEcomotifES when
                ' the debit bank country is "ES" and the mode is not SEPA, and with IsEcomotif
                ' otherwise; both receive the vcopenecoreason option. Equal residencies clear the
                ' reason.
                Case "YES"
                    If (Not (CInt(strPayorNonResident) = CInt(strBenefNonResident))) Then
                        strMsg = p_hashVal("ECO_MOTIF").ToString
                        If Not String.IsNullOrEmpty(strMsg) Then
                            If String.Compare(strCodeBankCountry, "ES") = 0 AndAlso String.Compare(GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "VcPAYMULmode", ""), "SEPA") <> 0 Then
                                If Not (IsEcomotifES(strMsg, GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcopenecoreason", "NO"))) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vcom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Else
                                If Not (IsEcomotif(strMsg, GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcopenecoreason", "NO"))) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vcom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            End If
                        End If
                    Else
                        'Ignore report TEMPente value 68.3
                        p_hashVal("ECO_MOTIF") = ""
                    End If
                Case Else
                    ' When the option is off, strict control rejects any supplied reason; without
                    ' strict control the value is left as imported.
                    If Me.m_blnStrictCtrl Then
                        If Not String.IsNullOrEmpty(p_hashVal("ECO_MOTIF").ToString) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
            End Select

            'Check Country
            Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vccountrycode", "NO")
                ' The declared country follows the same pattern: checked with IsCountryCode only
                ' when residencies differ, cleared when they match, and, with the option off,
                ' rejected under strict control if present. An empty country passes when the
                ' option is on.
                Case "YES"
                    strMsg = p_hashVal("COUNTRY").ToString
                    If Not String.IsNullOrEmpty(strMsg) Then
                        If (Not (CInt(strPayorNonResident) = CInt(strBenefNonResident))) Then
                            If Not (IsCountryCode(strMsg)) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Else
                            'Ignore report
                            p_hashVal("COUNTRY") = ""
                        End If
                    End If
                Case Else
                    If Me.m_blnStrictCtrl Then
                        If Not String.IsNullOrEmpty(p_hashVal("COUNTRY").ToString) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLARA", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
            End Select

            'Check Paiement Indicator 4.11
            Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcindpayment", "NO")
                ' With vcindpayment YES the payment indicator must be "1" or "2". Otherwise strict
                ' control rejects a supplied value, and the indicator is then forced to "1".
                Case "YES"
                    strMsg = p_hashVal("INDIC_PAIEMENT").ToString
                    If strMsg <> "1" AndAlso strMsg <> "2" Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INDICATEUR_P", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                Case Else
                    If Me.m_blnStrictCtrl Then
                        If Not String.IsNullOrEmpty(p_hashVal("INDIC_PAIEMENT").ToString) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINANCEMENT_", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    p_hashVal("INDIC_PAIEMENT") = "1"
            End Select

            'Check Paiement Action 4.12
            Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcactionpayment", "NO")
                ' With vcactionpayment YES the action must be "1", "2" or "3" and must fit the
                ' indicator: indicator "1" allows actions "1" and "2", and indicator "2" allows
                ' only "3". With the option off, the action is forced to "3" without this pairing
                ' check.
                Case "YES"
                    strMsg = p_hashVal("ACTION_PAIEMENT").ToString
                    If strMsg <> "1" AndAlso strMsg <> "2" AndAlso strMsg <> "3" Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ACTION_PAIEM", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    If String.Compare(p_hashVal("INDIC_PAIEMENT").ToString, "1") = 0 _
                       And String.Compare(p_hashVal("ACTION_PAIEMENT").ToString, "1") <> 0 _
                       And String.Compare(p_hashVal("ACTION_PAIEMENT").ToString, "2") <> 0 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ACTION_PAIEME", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    If String.Compare(p_hashVal("INDIC_PAIEMENT").ToString, "2") = 0 _
                            And String.Compare(p_hashVal("ACTION_PAIEMENT").ToString, "3") <> 0 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ACTION_PAIEME", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                Case Else
                    If Me.m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(p_hashVal("ACTION_PAIEMENT").ToString) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINANCEMENT_", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    p_hashVal("ACTION_PAIEMENT") = "3"
            End Select

            'Check Paiment Index
            If String.Compare(p_hashVal("ACTION_PAIEMENT").ToString, "1") = 0 Then
                'IF ACTION PAIEMENT is ´Payer avec marge´
                lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcindex", 0)
                ' Index, margin and free text are kept only for action "1". Each is bounded by its
                ' own profile length (vcindex, vcmarge, vcfreetext), all defaulting to 0, which
                ' rejects any non-empty value. For any other action they are reset to "", "0" and
                ' "".
                strMsg = p_hashVal("INDEX_VCC").ToString
                If Not (String.IsNullOrEmpty(strMsg)) AndAlso strMsg.Length > lngSize Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_IND", lngSize.ToString, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If

                'Check margin 4.14
                strMsg = p_hashVal("MARGE").ToString
                lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcmarge", 0)
                ' An empty margin defaults to "0", so MARGE leaves this block either as a supplied
                ' value within the limit or as "0".
                If Not (String.IsNullOrEmpty(strMsg)) Then
                    If strMsg.Length > lngSize Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MA", lngSize.ToString, p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                Else
                    'by default
                    p_hashVal("MARGE") = "0"
                End If

                'Check free text 4.15
                strMsg = p_hashVal("TEXTELIBRE").ToString
                lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcfreetext", 0)
                If Not (String.IsNullOrEmpty(strMsg)) AndAlso strMsg.Length > lngSize Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", lngSize.ToString, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            Else
                'IF ACTION PAIEMENT is ´´Régler à la BCC pour ordre´´
                p_hashVal("INDEX_VCC") = ""
                p_hashVal("MARGE") = "0"
                p_hashVal("TEXTELIBRE") = ""
            End If

            'insert 
            m_objDateTime = m_objDateTime.AddSeconds(1)
            ' m_objDateTime advances one second per record and is formatted as an ODBC timestamp
            ' literal of the shape {ts 'yyyy-MM-dd HH:mm:ss'}; the backslashes make t, s and the
            ' apostrophes literal. Successive records handled by this instance thus get distinct
            ' values, and the same literal is used below to find the inserted row.
            p_hashVal("DATE_TIME_CREAT") = m_objDateTime.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)

            ' Every hashtable entry except IDTRSVIR, PAYEE_GROUP, NUMTRN, LIB_REMISE and
            ' BENEF_LABEL becomes a VIR column. Hashtable order is not defined, but each key and
            ' its value are appended in the same pass, which keeps the two lists aligned.
            enuHash = p_hashVal.GetEnumerator()
            While enuHash.MoveNext
                ' We insert only necessary values
                If (String.Compare(enuHash.Key.ToString, "IDTRSVIR") <> 0 _
                            AndAlso String.Compare(enuHash.Key.ToString, "PAYEE_GROUP") <> 0 _
                            AndAlso String.Compare(enuHash.Key.ToString, "NUMTRN") <> 0) _
                            And (String.Compare(enuHash.Key.ToString, "LIB_REMISE") <> 0) _
                            AndAlso (String.Compare(enuHash.Key.ToString, "BENEF_LABEL") <> 0) Then
                    strMsg = ""
                    ' We insert column name
                    If (sbInsCol.Length = 0) Then
                        sbInsCol.Append(enuHash.Key.ToString)
                    Else
                        sbInsCol.Append(",")
                        sbInsCol.Append(enuHash.Key.ToString)
                    End If
                    ' We insert value 
                    If (String.Compare(enuHash.Key.ToString, "REC_DATE") = 0) Then
                        ' REC_DATE takes the server time through the ODBC {fn now()} function, and
                        ' DATE_TIME_CREAT is already a literal. Every other value passes through
                        ' FormatValue with the type held in p_hashType, and strMsg as left by that
                        ' call is what goes into the insert.
                        strMsg = "{fn now()}"
                    ElseIf String.Compare(enuHash.Key.ToString, "DATE_TIME_CREAT") = 0 Then
                        strMsg = enuHash.Value.ToString
                    Else
                        strMsg = enuHash.Value.ToString
                        ' p_hashType needs an entry for each inserted key, including IDPROFIL
                        ' added earlier; a missing type makes ToString throw into the outer Catch.
                        FormatValue(strMsg, p_hashType(enuHash.Key.ToString).ToString)
                    End If
                    If (sbInsVal.Length = 0) Then
                        sbInsVal.Append(strMsg.ToString)
                    Else
                        sbInsVal.Append(",")
                        sbInsVal.Append(strMsg.ToString)
                    End If
                End If
            End While
            ' The VIR insert and the id lookup have no inner Try blocks, so failures here raise
            ' the [3017] COM exception.
            sbRequest.Append(" INSERT INTO VIR (")
            sbRequest.Append(sbInsCol.ToString)
            sbRequest.Append(") VALUES (")
            sbRequest.Append(sbInsVal)
            sbRequest.Append(")")
            p_oCmd.CommandText = sbRequest.ToString
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            sbRequest.Remove(0, sbRequest.Length)


            'Get created IDTRVISR
            sbRequest.Append("select IDTRSVIR from VIR where RANDOM = ")
            ' The generated IDTRSVIR is found through RANDOM, the batch id and the creation
            ' timestamp literal. The first row is taken, and no row at all makes the field access
            ' throw.
            sbRequest.Append(p_hashVal("RANDOM").ToString)
            sbRequest.Append(" AND IDBATCH = ")
            sbRequest.Append(p_lngIdBatch.ToString)
            sbRequest.Append(" AND DATE_TIME_CREAT = ")
            sbRequest.Append(p_hashVal("DATE_TIME_CREAT").ToString)
            p_oCmd.CommandText = sbRequest.ToString
            oRs = p_oCmd.Execute()
            sbRequest.Remove(0, sbRequest.Length)
            Dim ilngGenIdTrsVir As Long
            'Update Beneficiary Presentation Service----------------------------------------------
            ilngGenIdTrsVir = CLng(oRs.Fields("IDTRSVIR").Value)
            oRs.Close()
            oRs = Nothing

            ' When IDTRSOP is set, the staged beneficiary row is moved from the import's IDTRSVIR
            ' to the new VIR id through IDTRSVIRPROD, and its IDTRSVIR is cleared.
            If p_hashVal("IDTRSOP").ToString <> "" Then

                sbRequest.Append("UPDATE BENEF_TMP SET IDTRSVIR = NULL ,IDTRSVIRPROD = ")
                sbRequest.Append(ilngGenIdTrsVir)
                sbRequest.Append(" WHERE IDTRSVIR = ")
                sbRequest.Append(p_hashVal("IDTRSVIR").ToString)
                p_oCmd.CommandText = sbRequest.ToString
                oRs = p_oCmd.Execute()
                sbRequest.Remove(0, sbRequest.Length)

            End If

            ' Status is recorded for the new VIR row with the resolved debit account and names.
            ' This happens before the invoice checks run.
            m_UpdateStatus(p_oCmd, ilngGenIdTrsVir.ToString, p_hashVal("STATUS").ToString, p_hashVal("ACCT_FROM").ToString, p_hashVal("AMOUNT").ToString, p_hashVal("CURRENCY_AMOUNT").ToString, p_hashVal("OP_DATE").ToString, p_hashVal("BENEF_NAME").ToString, p_hashVal("PAYE").ToString, _
        p_hashVal("OP_DATE_INIT").ToString, "")

            'Manage url
            If GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcurldoc", 0) = 1 Then
                ' With vcurldoc 1 the document URL belongs to the transfer and is handled by
                ' m_CtrlII_urlvir. p_blnSuccess is set True first so that the callee's result
                ' alone decides whether to stop. With vcurldoc 2, URLs are taken per invoice in
                ' the loop instead.
                p_blnSuccess = True
                m_CtrlII_urlvir(p_oCmd, p_hashVal, "vcom", ilngGenIdTrsVir, p_hwdRjFile, p_blnSuccess, p_i)
                If Not p_blnSuccess Then
                    Exit Sub
                End If
            End If

            'Check invoices
            sbRequest.Append("SELECT * FROM FACT_VIRCOM_TMP WHERE IDTRSVIR = ")
            ' Invoice rows are read from staging again. A record with none at all is rejected,
            ' even when NBR_FACTURE was "0".
            sbRequest.Append(p_hashVal("IDTRSVIR").ToString)
            p_oCmd.CommandText = sbRequest.ToString
            oRs = p_oCmd.Execute()
            sbRequest.Remove(0, sbRequest.Length)
            If oRs.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DETA_FACT_NR", "", p_hwdRjFile, "vcom")
                p_blnSuccess = False
                Exit Sub
            End If
            lngCountFact = 0

            ' Each staged invoice is checked in turn and its INSERT is only built, not run. The
            ' first failing row exits before any FACT_VIRCOM insert for this record has executed.
            While Not (oRs.EOF)
                strTypeFactTmp = ""
                strSignFactTmp = ""
                strUrlDoc = ""
                ' DeductFactTypeSign fills strTypeFactTmp and strSignFactTmp from the row's TYPE,
                ' SIGNE and TYPE_XML under the three invoice profile options. These drive the type
                ' and sign checks, the type written to the insert and the sign used for the
                ' balance. The strings are cleared first so nothing carries over from the previous
                ' row.
                Call DeductFactTypeSign(strTypeFactTmp, strSignFactTmp, "vcom", _
                                        GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicetype", "NO"), _
                                        GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicesign", "NO"), _
                                        GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicexmltype", "NO"), _
                                        oRs.Fields("TYPE").Value.ToString, _
                                        oRs.Fields("SIGNE").Value.ToString, _
                                        oRs.Fields("TYPE_XML").Value.ToString)
                '1 : Check Invoice type
                If GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicetype", "NO") = "YES" Then
                    ' With vcinvoicetype YES, a type must be derived and accepted by
                    ' IsInvoiceType.
                    If String.IsNullOrEmpty(strTypeFactTmp) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_FAC", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        If Not (IsInvoiceType(strTypeFactTmp)) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_FACT", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                End If

                '2 : Check Invoice xml type
                strMsg = (oRs.Fields("TYPE_XML").Value.ToString)
                ' With vcinvoicexmltype YES, TYPE_XML must be one of the eight fixed codes listed.
                ' An unknown code is reported with the code itself as parameter.
                If GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicexmltype", "NO") = "YES" Then
                    If String.IsNullOrEmpty(strMsg) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_XMLTYPE", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        Select Case strMsg
                            Case "CINV", "CNFA", "CREN", "DEBN", "DNFA", "HIRI", "MSIN", "SBIN"
                            Case Else
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_XMLTYPE_INVALID", strMsg, p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                        End Select
                    End If
                End If

                '3 : Check INVOICE Add info
                lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoiceaddinfo", 0)
                ' ADD_INFO is optional and bounded by vcinvoiceaddinfo, whose default 0 rejects
                ' any text unless configured.
                strMsg = oRs.Fields("ADD_INFO").Value.ToString
                If Not (String.IsNullOrEmpty(strMsg)) AndAlso strMsg.Length > lngSize Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_ADDINFO", lngSize.ToString, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If

                '4 : Check INVOICE Library
                lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicelabel", 15)
                ' LIBELLE is optional, with a default limit of 15 characters.
                strMsg = oRs.Fields("LIBELLE").Value.ToString
                If Not (String.IsNullOrEmpty(strMsg)) AndAlso strMsg.Length > lngSize Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_LI", lngSize.ToString, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If

                '5 : Check INVOICE Number
                lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicenumber", 0)
                ' With a limit of 0, NUMDOC must be empty. With a positive limit it is mandatory
                ' and bounded: limit 10 rejects both an empty number and an 11-character one, with
                ' different codes.
                strMsg = oRs.Fields("NUMDOC").Value.ToString
                If Not (String.IsNullOrEmpty(strMsg)) Then
                    If strMsg.Length > lngSize Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_VCOM_IMP_ERR1", lngSize.ToString, p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                Else
                    If lngSize > 0 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_VCOM_IMP_ERR2", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                End If

                '6 : Check INVOICE Sign (pos or neg) 
                If GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicesign", "NO") = "YES" Then
                    ' With vcinvoicesign YES the derived sign must be "1" or "2"; an empty sign
                    ' has its own rejection code.
                    If Not String.IsNullOrEmpty(strSignFactTmp) Then
                        If strSignFactTmp <> "1" AndAlso strSignFactTmp <> "2" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_SIGNE_FACTU", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_SIGNE_FACTUR", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If

                '7 : Check INVOICE Internal reference
                lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoiceintref", 15)
                ' REFINTERNE, and REFBENEF below, are optional, each bounded by its profile length
                ' with 15 as default.
                strMsg = oRs.Fields("REFINTERNE").Value.ToString
                If Not (String.IsNullOrEmpty(strMsg)) AndAlso strMsg.Length > lngSize Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_REF", lngSize.ToString, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If

                '8 : Check INVOICE Beneficiary reference
                lngSize = GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicebenefref", 15)
                strMsg = oRs.Fields("REFBENEF").Value.ToString
                If Not (String.IsNullOrEmpty(strMsg)) AndAlso strMsg.Length > lngSize Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_REFE", lngSize.ToString, p_hwdRjFile, "vcom")
                    p_blnSuccess = False
                    Exit Sub
                End If

                '9 : Check invoice date
                Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicedate", "NO")
                    Case "YES"
                        ' With vcinvoicedate YES the issue date is mandatory. It is converted with
                        ' CDate, rendered as MM-dd-yyyy and validated, then rearranged by position
                        ' (year from index 6, month from 0, day from 3) into an ODBC {ts
                        ' 'yyyy-MM-dd 00:00:00'} literal, dropping any time part. With the option
                        ' off, the SQL keyword null is written.
                        If String.IsNullOrEmpty(oRs.Fields("DATESAIS").Value.ToString) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_EMISSI", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            If Not (IsValidDate(CDate(oRs.Fields("DATESAIS").Value).ToString("MM-dd-yyyy"))) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE_", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                '2008-01-01 00:00:00
                                strDateSaisFactTmp = CDate(oRs.Fields("DATESAIS").Value).ToString("MM-dd-yyyy")
                                strDateSaisFactTmp = "{ts '" + strDateSaisFactTmp.Substring(6, 4) + "-" + strDateSaisFactTmp.Substring(0, 2) + "-" + strDateSaisFactTmp.Substring(3, 2) + " 00:00:00'}"
                            End If
                        End If
                    Case Else
                        strDateSaisFactTmp = "null"
                End Select

                '10 : Check INVOICE due date
                Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoiceduedate", "NO")
                    ' The due date follows the same rules under vcinvoiceduedate, with its own
                    ' rejection codes.
                    Case "YES"
                        If String.IsNullOrEmpty(oRs.Fields("DATEECH").Value.ToString) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_VCOM_IMP_ERR3", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            If Not (IsValidDate(CDate(oRs.Fields("DATEECH").Value).ToString("MM-dd-yyyy"))) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_VCOM_IMP_ERR4", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                strDateEchFactTmp = CDate(oRs.Fields("DATEECH").Value).ToString("MM-dd-yyyy")
                                strDateEchFactTmp = "{ts '" + strDateEchFactTmp.Substring(6, 4) + "-" + strDateEchFactTmp.Substring(0, 2) + "-" + strDateEchFactTmp.Substring(3, 2) + " 00:00:00'}"
                            End If
                        End If
                    Case Else
                        strDateEchFactTmp = "null"
                End Select

                '11 : Check Invoice amount payed
                Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicepaidamount", "NO")
                    Case "YES"
                        ' With vcinvoicepaidamount YES the paid amount is mandatory and must pass
                        ' IsValidAmount. AmountToSql gives the form written to the insert, and the
                        ' amount moves lngSolde by sign: 100 with sign "1" and 30 with sign "2"
                        ' leave 70.
                        strMsg = (oRs.Fields("MONTANTPAYE").Value.ToString)
                        If String.IsNullOrEmpty(strMsg) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_PAYE_", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            If Not (IsValidAmount(strMsg)) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_PAYE_I", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                strMtPayeFactTmp = AmountToSql(strMsg)
                                If String.Compare(strSignFactTmp, "1") = 0 Then
                                    lngSolde += CDec(AmountToDbl(strMsg))
                                Else
                                    lngSolde -= CDec(AmountToDbl(strMsg))
                                End If

                            End If
                        End If

                    Case Else
                        strMtPayeFactTmp = "null"
                End Select

                '12 : Check invoice amount due
                Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicedueamount", "NO")
                    Case "YES"
                        ' Under vcinvoicedueamount the due amount is mandatory, must pass
                        ' IsValidAmount, and is written in AmountToSql form.
                        strMsg = (oRs.Fields("MONTANTFACTURE").Value.ToString)
                        If String.IsNullOrEmpty(strMsg) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_FACTU", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            If Not (IsValidAmount(strMsg)) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_FACTUR", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                strMtFactFactTmp = AmountToSql(strMsg)
                            End If
                        End If
                    Case Else
                        strMtFactFactTmp = "null"
                End Select

                '13 : Check invoice amount gap
                Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoiceamountgap", "NO")
                    Case "YES"
                        ' With vcinvoiceamountgap YES the gap must equal due minus paid, computed
                        ' on the SQL forms of both: due 120 and paid 100 accept a gap of 20 and
                        ' reject 25.
                        strMsg = (oRs.Fields("AMOUNTGAP").Value.ToString)
                        If String.IsNullOrEmpty(strMsg) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_ECA", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            If CDec(AmountToDbl(strMtFactFactTmp)) - CDec(AmountToDbl(strMtPayeFactTmp)) <> CDec(AmountToDbl(strMsg)) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_ECAR", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            strAmountGapFactTmp = AmountToSql(strMsg)
                        End If
                    Case Else
                        strAmountGapFactTmp = "null"
                End Select

                '14 : Check Invoice Gap reason
                Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicegapreason", "NO")
                    Case "YES"
                        ' With vcinvoicegapreason YES, a zero gap must have no justification and
                        ' stores "0", while a non-zero gap needs a justification from "1" to "9".
                        ' With the option off, "0" is stored.
                        If AmountToDbl(strAmountGapFactTmp) = 0 Then
                            If Not String.IsNullOrEmpty((oRs.Fields("JUSTIFICATION").Value.ToString)) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_ECAR_2", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                strJustifsFactTmp = "0"
                            End If
                        Else
                            strJustifsFactTmp = (oRs.Fields("JUSTIFICATION").Value.ToString)
                            If String.IsNullOrEmpty(strJustifsFactTmp) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_JUSTIFICATIO", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                Select Case strJustifsFactTmp
                                    Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                    Case Else
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_JUSTIFICATION_", "", p_hwdRjFile, "vcom")
                                        p_blnSuccess = False
                                        Exit Sub
                                End Select
                            End If

                        End If

                    Case Else
                        strJustifsFactTmp = "0"
                End Select

                '15 : Check the presence of a currency amount
                If lngSize2 = 1 Then
                    ' With vctype 1 each invoice must carry a valid currency code, which is stored
                    ' quoted. A code different from the record's currency clears bCurMatched and
                    ' so disables the final balance test. Otherwise the column gets null.
                    strMsg = (oRs.Fields("CURRENCY_AMOUNT").Value.ToString)
                    If String.IsNullOrEmpty(strMsg) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEVISE_NON_", "", p_hwdRjFile, "vcom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        If Not (IsCurrencyCode(strMsg)) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DEVISE_", "", p_hwdRjFile, "vcom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            If String.Compare(p_hashVal("CURRENCY_AMOUNT").ToString, strMsg) <> 0 Then
                                bCurMatched = False
                            End If
                            strCurrencyAmountFact = strMsg
                        End If
                    End If
                Else
                    strCurrencyAmountFact = "null"

                End If

                'Check Url---------------------------------------------------
                If GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcurldoc", 0) = 2 Then
                    ' With vcurldoc 2, each invoice's URL is written as a quoted string with
                    ' apostrophes doubled, or as null when absent. Any other setting writes null.
                    If oRs.Fields("URL").Value Is DBNull.Value Then
                        strUrlDoc = "null"
                    Else
                        strUrlDoc = "'" + oRs.Fields("URL").Value.ToString.Replace("'", "''") + "'"
                    End If
                Else
                    strUrlDoc = "null"
                End If
                '-------------------------------------------------------------

                ReDim Preserve astrRequestFact(lngCountFact)
                ' The statement is stored, not executed. NUMLIGFACT numbers the lines from 1 in
                ' read order, and IDTRSVIR is the newly generated VIR id, not the staging id.
                sbRequest.Append("INSERT INTO FACT_VIRCOM (VUNAME,VPNAME,SIGNE,NUMLIGFACT,IDTRSVIR,TYPE,LIBELLE,REFINTERNE,DATESAIS,MONTANTPAYE,REFBENEF,MONTANTFACTURE,JUSTIFICATION,TYPE_XML,ADD_INFO,NUMDOC,DATEECH,CURRENCY_AMOUNT,URL) VALUES ('")
                sbRequest.Append(oRs.Fields("VUNAME").Value.ToString.Replace("'", "''"))
                sbRequest.Append("','")
                sbRequest.Append(oRs.Fields("VPNAME").Value.ToString.Replace("'", "''"))
                sbRequest.Append("',")
                ' SIGNE is written from the raw staged value re-parsed as an invariant integer,
                ' not from the derived sign. A non-integer value throws into the outer Catch.
                sbRequest.Append(Long.Parse(oRs.Fields("SIGNE").Value.ToString, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture))
                sbRequest.Append(",")
                sbRequest.Append(CStr(lngCountFact + 1))
                sbRequest.Append(",")
                sbRequest.Append(ilngGenIdTrsVir.ToString)
                sbRequest.Append(",")
                ' The derived type is appended as a bare SQL value, without quotes.
                sbRequest.Append(strTypeFactTmp)
                sbRequest.Append(",N'")
                sbRequest.Append(oRs.Fields("LIBELLE").Value.ToString.Replace("'", "''"))
                sbRequest.Append("',N'")
                sbRequest.Append(oRs.Fields("REFINTERNE").Value.ToString.Replace("'", "''"))
                sbRequest.Append("',")
                sbRequest.Append(strDateSaisFactTmp)
                sbRequest.Append(",")
                sbRequest.Append(strMtPayeFactTmp)
                sbRequest.Append(",N'")
                sbRequest.Append(oRs.Fields("REFBENEF").Value.ToString.Replace("'", "''"))
                sbRequest.Append("',")
                sbRequest.Append(strMtFactFactTmp)
                sbRequest.Append(",")
                sbRequest.Append(strJustifsFactTmp)
                sbRequest.Append(",N'")
                sbRequest.Append(oRs.Fields("TYPE_XML").Value.ToString.Replace("'", "''"))
                sbRequest.Append("',N'")
                sbRequest.Append(oRs.Fields("ADD_INFO").Value.ToString.Replace("'", "''"))
                sbRequest.Append("',N'")
                sbRequest.Append(oRs.Fields("NUMDOC").Value.ToString.Replace("'", "''"))
                sbRequest.Append("',")
                sbRequest.Append(strDateEchFactTmp)
                sbRequest.Append(",")
                ' Quotes are added only around a real currency code, so the literal null stays a
                ' SQL null.
                If lngSize2 = 1 Then
                    sbRequest.Append("'")
                    sbRequest.Append(strCurrencyAmountFact)
                    sbRequest.Append("'")
                Else
                    sbRequest.Append(strCurrencyAmountFact)
                End If
                sbRequest.Append(",")
                sbRequest.Append(strUrlDoc)
                sbRequest.Append(")")
                astrRequestFact(lngCountFact) = sbRequest.ToString
                sbRequest.Remove(0, sbRequest.Length)
                lngCountFact += 1
                oRs.MoveNext()
            End While
            oRs.Close()
            oRs = Nothing

            ' The buffered invoice inserts run in read order only after every row has passed. A
            ' database error during them ends in the outer Catch.
            If Not (astrRequestFact Is Nothing) Then
                lngFactNum = astrRequestFact.Length - 1
                lngCountFact = 0
                While lngCountFact <= lngFactNum
                    p_oCmd.CommandText = astrRequestFact(lngCountFact)
                    p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    lngCountFact += 1
                End While
            End If

            ' The total check runs only when every invoice currency matched and
            ' vcinvoicepaidamount is YES. With vcinvoicesign YES the signed sum must equal AMOUNT
            ' exactly; otherwise only absolute values are compared. A balance of -70 against
            ' AMOUNT 70 fails the first test and passes the second. This check runs after the
            ' invoice inserts.
            If bCurMatched Then
                Select Case GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicepaidamount", "NO")
                    Case "YES"
                        If GetValueProfilEx(Me.Service_Name, Me.Dsn_App, strProfilName, "vcinvoicesign", "NO") = "YES" Then
                            If lngSolde <> CDec(AmountToDbl(p_hashVal("AMOUNT").ToString)) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_MONTANT_T", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Else
                            If Math.Abs(lngSolde) <> Math.Abs(CDec(AmountToDbl(p_hashVal("AMOUNT").ToString))) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_MONTANT_T", "", p_hwdRjFile, "vcom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                End Select
            End If


            ' p_blnSuccess ends True only when every check and insert above has completed.
            p_blnSuccess = True

        Catch ex As Exception
            ' Unexpected errors release the open recordset and are rethrown as a COM exception
            ' tagged [3017]. The stack trace, wrapped in an HTML comment, is attached only while
            ' WriteStackTrace is still False; that flag is then set, so later errors carry the
            ' message alone.
            Dim oCmd1 As ADODB.Command = Nothing
            Dim oCn As ADODB.Connection = Nothing
            FreeDbContext(oRs, oCmd1, oCn, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3017]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[3017]" + ex.Message)
            End If
        Finally
            ' Runs on every exit, including the many rejections that leave a recordset open after
            ' an EOF test, so oRs is released there.
            FreeDbContext(oRs, Nothing, Nothing, 0)
            ' Setting the remaining locals to Nothing only drops this method's own references.
            enuHash = Nothing
            sbInsCol = Nothing
            sbInsVal = Nothing
            strMsg = Nothing
            oControl = Nothing
            strProfilName = Nothing
            strBenefBankCountry = Nothing
            strPayerBankCountry = Nothing
            strCodeBankCountry = Nothing
            strLibBank = Nothing
            strBenefNonResident = Nothing
            strPayorNonResident = Nothing
            strSignInvCharge = Nothing
            strTypeFactTmp = Nothing
            strSignFactTmp = Nothing
            strTypeXmlFactTmp = Nothing
            strDateSaisFactTmp = Nothing
            strDateEchFactTmp = Nothing
            strMtPayeFactTmp = Nothing
            strMtFactFactTmp = Nothing
            strAmountGapFactTmp = Nothing
            strJustifsFactTmp = Nothing
        End Try
    End Sub

End Class
