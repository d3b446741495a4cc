Imports System.Text
Imports System.IO
Imports System.Math
Imports System.Globalization
Imports ADODB
Imports System.Collections.Generic

Partial Public Class ImplIMP
    Inherits BASE


    ''' <summary>
    ''' Validates one imported transfer record held in p_hashVal against the database and against
    ''' the options of its host profile. It rewrites or clears the fields it does not accept, then
    ''' inserts the record into VIR and runs the follow-up steps. Checks run in a fixed order, and a
    ''' failed check calls m_GenXmlRptRejet with a message key and the rejection writer p_hwdRjFile,
    ''' then leaves. Each field is read as p_hashVal.Item(key).ToString, so every key read must be
    ''' present: a missing key yields Nothing, and ToString on it throws into the outer Catch.
    ''' </summary>
    Private Sub m_CtrlII_vint(ByRef p_hashType As Hashtable, ByRef p_hashVal As Hashtable, ByRef p_oCmd As ADODB.Command, ByRef p_blnSuccess As Boolean, ByRef p_hwdRjFile As IO.StreamWriter, ByRef p_hwdRptFile As IO.StreamWriter, ByVal p_i As Integer, ByVal p_lngIdBatch As Long)
        ' One builder holds the text of every SQL statement in turn. Each block appends its text,
        ' runs it through the shared p_oCmd, then empties the builder with Remove(0, Length). A
        ' block that skipped that step would leave its text in front of the next statement.
        Dim m_sbSQLSyBf As New Text.StringBuilder("", 4096)
        ' m_sbColumns and m_sbValues collect the column list and the value list of the final
        ' INSERT INTO VIR. Both are filled in the same pass over the record, so the Nth column
        ' always lines up with the Nth value.
        Dim m_sbColumns As New Text.StringBuilder("", 4096)
        Dim m_sbValues As New Text.StringBuilder("", 4096)
        Dim m_strValue As String = ""
        ' Profile name read from PROFIL_PAY.PROFORMNAME. Every GetValueProfilEx call after the
        ' category lookup is keyed on it, so it must be set before any profile option is read.
        Dim m_strHostCode As String = Nothing
        ' Residence flag of the ordering party, as the text of SIGN_ENT.NONRESIDENT. A distinct
        ' payer replaces it with its own flag. It is compared with m_BenefNonResident to decide
        ' whether the economic reason and country declarations are checked or dropped.
        Dim m_strNoneResidentAbr As String = Nothing
        ' Beneficiary residence flag taken from the BENEF row joined in the category query. It is
        ' empty when no beneficiary with that name exists for the entity.
        Dim m_BenefNonResident As String = Nothing
        ' Country of the beneficiary's bank, read from the beneficiary row. It feeds the US
        ' control on currency and country, and it is passed to m_CtrlIIBenefFromVirImp and
        ' m_IsAeEcoMotif.
        Dim m_strBankCountry As String = Nothing
        Dim m_strBankBic As String = Nothing
        ' Country of the agency holding the debit account. It drives the SEPA zone check on the
        ' debit side and picks the FR, ES, BE, DE or NL declaration branch in CRG mode.
        Dim m_strHostBankCountry As String = Nothing
        ' Bank label of the debit account's agency. When Vialldebitaccount is NO, it must equal
        ' BANKEMET.
        Dim m_strLibHostBank As String = Nothing
        ' RIB of the registered beneficiary, taken from the category query. When MAJAUTBENEF is 0,
        ' it must be non-empty and must match the RIB read from BENEF_TMP or BENEF.
        Dim m_strBenefRib As String = Nothing
        Dim m_rsTmp As ADODB.Recordset = Nothing
        Dim m_CodeResult As Integer
        ' Passed to m_CtrlIIBenefFromVirImp and read back after the call. When it is True, the
        ' routine stops with p_blnSuccess False and writes no rejection of its own.
        Dim m_blnDtoutliers As Boolean = False
        ' Limit reused by many length checks, reloaded from a profile key just before each one.
        ' Because the checks test Length > m_lValMax, a limit of 0 rejects any non-empty value
        ' wherever no emptiness guard comes first.
        Dim m_lValMax As Integer
        Dim m_dblValue As Double
        Dim m_i As Integer
        Dim m_intBeneficiaryMaxLength As Integer = 0
        ' Holds indices 0 to 12. The Belgian series are numbered from 1 to ViBEseries, so index 0
        ' goes unused and ViBEseries must not exceed 12.
        Dim m_blnIsBEseriesFilled(12) As Boolean
        Dim m_intNbrBeSeries As Integer
        ' Key of the VIR row created at the end. It is read back after the insert and handed to
        ' m_UpdateStatus, m_CtrlII_urlvir and m_CtrlII_invoices.
        Dim m_lngIDTRSVIR As Long
        Dim m_hashEnum As IDictionaryEnumerator = Nothing

        ' Despite their names, these three hold the beneficiary's BENEF_LABEL, BENEF_ADDRESS and
        ' BENEF_TOWN. They start as empty strings, so the US control sees length 0 when no
        ' beneficiary row was read.
        Dim CodeCpteLocale As String = ""
        Dim CodeBicBnkBenef As String = ""
        Dim LibBankLocale As String = ""

        ' Exit Sub inside this block passes through Finally, which releases the recordset. Nothing
        ' follows the Try statement, so Exit Try has the same effect: it runs Finally and ends the
        ' routine.
        Try
            ' Only transfers whose VIR_TYPE is exactly the text "3" go on. An empty value and any
            ' other text take different rejection keys; for example "03" fails String.Compare and
            ' is rejected.
            m_strValue = p_hashVal.Item("VIR_TYPE").ToString()
            If String.IsNullOrEmpty(m_strValue) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSA", "", p_hwdRjFile, "vint")
                Exit Sub
            Else
                If String.Compare(m_strValue, "3") <> 0 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSAC", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
            End If

            ' VERIFICATION de la BANQUE EMETTRICE
            m_strValue = (p_hashVal.Item("BANKEMET").ToString())
            ' The issuing bank must name an ENTITE row with TYPE_PARTENAIRE 1. Quotes are doubled
            ' and the value is trimmed before it is placed in the SQL text.
            If Not String.IsNullOrEmpty(m_strValue) Then
                m_sbSQLSyBf.Append("Select VPNAME from ENTITE where VPNAME = '")
                m_sbSQLSyBf.Append(m_strValue.Replace("'", "''").Trim)
                m_sbSQLSyBf.Append("' and TYPE_PARTENAIRE = 1")
                Try
                    p_oCmd.CommandText = m_sbSQLSyBf.ToString
                    m_rsTmp = p_oCmd.Execute
                    m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
                Catch ex As Exception
                    ' A query that throws is reported with its exception message under
                    ' IDS_ERREUR_DE_R instead of being raised. m_rsTmp is set to Nothing so
                    ' Finally has no recordset to free.
                    m_rsTmp = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vint")
                    Exit Sub
                End Try
                ' No matching ENTITE row means the issuing bank is unknown for this transaction
                ' type, and the record is rejected.
                If m_rsTmp.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMET", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
                ' The recordset is closed and released before m_rsTmp is reused by the next query.
                m_rsTmp.Close()
                m_rsTmp = Nothing
            Else
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMETT", "", p_hwdRjFile, "vint")
                Exit Sub
            End If
            ' fin de vérification de la banque emettrice

            If String.IsNullOrEmpty(p_hashVal.Item("IDCAT").ToString) Then
                p_hashVal.Item("IDCAT") = ""
            Else
                Dim m_lngIdCat As Long
                ' A non-empty category must parse as a whole number in the invariant culture. For
                ' example, "12" passes and "1a" is rejected. The category is later pasted unquoted
                ' into the category join, which is why it must be numeric.
                If Not Long.TryParse(p_hashVal.Item("IDCAT").ToString, NumberStyles.Integer, CultureInfo.InvariantCulture, m_lngIdCat) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
            End If

            ' Finds the category and profile for this entity. CAT_TRANS_PAY and PROFIL_PAY are
            ' limited to transaction type 3, the profile is matched on CODEAGENCE = BANKEMET,
            ' options come from OPT_IMPORT2, and the beneficiary row is the one named PAYE. The
            ' joins are written as LEFT JOINs, but the WHERE test PROFIL_PAY.CATEGORIE =
            ' CAT_TRANS_PAY.IDCAT drops rows that lack either table. Categories listed in
            ' AUTOACCTRANS for User_Name are excluded.
            m_sbSQLSyBf.Append("SELECT	CAT_TRANS_PAY.IDCAT,PROFIL_PAY.IDPROFIL,PROFIL_PAY.PROFORMNAME,OPT_IMPORT2.MAJAUTBENEF,OPT_IMPORT2.CONVRIBTIERS,OPT_IMPORT2.DEDUCTCODEBIC,OPT_IMPORT2.CODEBENEFONLY,BENEF.BENEF_NON_RESIDENT,BENEF.BENEF_RIB " &
                               "FROM ENTITE " &
                               "LEFT OUTER JOIN CAT_TRANS_PAY ON (ENTITE.VPNAME=CAT_TRANS_PAY.VPNAME AND TYPETRANS=3 and IDCAT=")
            m_sbSQLSyBf.Append(p_hashVal.Item("IDCAT").ToString)
            m_sbSQLSyBf.Append(") LEFT OUTER JOIN PROFIL_PAY ON (PROFIL_PAY.TYPETRANS=3 and ENTITE.VPNAME=PROFIL_PAY.VPNAME AND CODEAGENCE=N'")
            m_sbSQLSyBf.Append(p_hashVal.Item("BANKEMET").ToString.Replace("'", "''").Trim)
            m_sbSQLSyBf.Append("') ")
            m_sbSQLSyBf.Append("LEFT OUTER JOIN OPT_IMPORT2 ON (ENTITE.VPNAME=OPT_IMPORT2.VPNAME AND OPT_IMPORT2.IDCAT=CAT_TRANS_PAY.IDCAT) " &
                               "LEFT OUTER JOIN BENEF ON (ENTITE.VPNAME=BENEF.VPNAME and BENEF.BENEF_NAME=N'")
            m_sbSQLSyBf.Append(p_hashVal.Item("PAYE").ToString.Replace("'", "''").Trim)
            m_sbSQLSyBf.Append("') " &
                               "WHERE ENTITE.VPNAME='")
            ' Entity_Name and User_Name come from the class and are inserted into the text without
            ' quote doubling. The PAYE and BANKEMET values have their quotes doubled.
            m_sbSQLSyBf.Append(Entity_Name)
            m_sbSQLSyBf.Append("'AND PROFIL_PAY.CATEGORIE=CAT_TRANS_PAY.IDCAT " &
                               "AND CAT_TRANS_PAY.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
            m_sbSQLSyBf.Append(User_Name)
            m_sbSQLSyBf.Append("')")
            Try
                p_oCmd.CommandText = m_sbSQLSyBf.ToString
                m_rsTmp = p_oCmd.Execute
                m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
            Catch ex As Exception
                m_rsTmp = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vint")
                Exit Sub
            End Try
            ' An empty result covers an unknown category, a missing profile and a category
            ' excluded for the user alike. All three share IDS_CATEGORIE_DE_TRA. When rows exist,
            ' only the first is read.
            If m_rsTmp.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "vint")
                Exit Sub
            Else
                ' PROFORMNAME becomes the host code for all profile lookups. IDPROFIL is written
                ' into the record, so it also becomes a column of the final VIR insert.
                m_strHostCode = m_rsTmp.Fields("PROFORMNAME").Value.ToString
                p_hashVal.Item("IDPROFIL") = m_rsTmp.Fields("IDPROFIL").Value.ToString
            End If
            ' A NULL PROFORMNAME reads as an empty string through DBNull.ToString, which lands
            ' here and rejects the record as having no profile.
            If String.IsNullOrEmpty(m_strHostCode) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAS_DE_PROF", "", p_hwdRjFile, "vint")
                Exit Sub
            End If

            Dim majbnf As Integer
            Dim ctrlrib As Integer
            Dim ctrlbicdeduc As Integer
            Dim ctrlrefonly As Integer

            ' A NULL option column gives an empty string through DBNull.ToString and is taken as
            ' 0; any other value is converted to Integer. For example, MAJAUTBENEF NULL gives
            ' majbnf 0, which later requires the beneficiary to exist already.
            If String.IsNullOrEmpty(m_rsTmp.Fields("MAJAUTBENEF").Value.ToString()) Then
                majbnf = 0
            Else
                majbnf = CType(m_rsTmp.Fields("MAJAUTBENEF").Value, Integer)
            End If

            If String.IsNullOrEmpty(m_rsTmp.Fields("CONVRIBTIERS").Value.ToString()) Then
                ctrlrib = 0
            Else
                ctrlrib = CType(m_rsTmp.Fields("CONVRIBTIERS").Value, Integer)
            End If

            If String.IsNullOrEmpty(m_rsTmp.Fields("DEDUCTCODEBIC").Value.ToString()) Then
                ctrlbicdeduc = 0
            Else
                ctrlbicdeduc = CType(m_rsTmp.Fields("DEDUCTCODEBIC").Value, Integer)
            End If

            If String.IsNullOrEmpty(m_rsTmp.Fields("CODEBENEFONLY").Value.ToString()) Then
                ctrlrefonly = 0
            Else
                ctrlrefonly = CType(m_rsTmp.Fields("CODEBENEFONLY").Value, Integer)
            End If
            ' Both beneficiary values come from the LEFT JOIN on BENEF, so they read as empty
            ' strings when no beneficiary with the name in PAYE exists for the entity.
            m_BenefNonResident = m_rsTmp.Fields("BENEF_NON_RESIDENT").Value.ToString
            m_strBenefRib = m_rsTmp.Fields("BENEF_RIB").Value.ToString
            ' The category recordset is released here. The option flags and beneficiary values
            ' were copied out first, because nothing reads this row again.
            m_rsTmp.Close()
            m_rsTmp = Nothing

            ' get profil fields
            m_intBeneficiaryMaxLength = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vithpnamemaxlength", 35)

            ' The ordering party in DONORDRE is required and must exist in SIGN_ENT. Its
            ' NONRESIDENT value becomes the residence flag used in the declaration checks.
            m_strValue = p_hashVal.Item("DONORDRE").ToString
            If Not String.IsNullOrEmpty(m_strValue) Then
                m_sbSQLSyBf.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                m_sbSQLSyBf.Append(m_strValue.Replace("'", "''").Trim)
                m_sbSQLSyBf.Append("'")
                Try
                    p_oCmd.CommandText = m_sbSQLSyBf.ToString
                    m_rsTmp = p_oCmd.Execute
                    m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
                Catch ex As Exception
                    m_rsTmp = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vint")
                    Exit Sub
                End Try
                If m_rsTmp.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DOR", "", p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    ' NONRESIDENT is converted through CInt and back to text; for example, 1
                    ' becomes "1". A NULL column cannot be converted and ends in the outer Catch.
                    Dim m_intNonResident As Integer = CInt(m_rsTmp.Fields("NONRESIDENT").Value)
                    m_strNoneResidentAbr = m_intNonResident.ToString
                    If String.IsNullOrEmpty(m_strNoneResidentAbr) Then
                        m_strNoneResidentAbr = "0"
                    End If
                End If
                m_rsTmp.Close()
                m_rsTmp = Nothing
            Else
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DORD", "", p_hwdRjFile, "vint")
                Exit Sub
            End If

            ' With MAJAUTBENEF 0, the beneficiary must already be registered: PAYE must be filled
            ' and must name a BENEF row with a RIB. Any other value hands the beneficiary data to
            ' m_CtrlIIBenefFromVirImp instead.
            If majbnf = 0 Then
                If String.IsNullOrEmpty(p_hashVal.Item("PAYE").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_NON_RE", "", p_hwdRjFile, "vint")
                    Exit Sub
                ElseIf String.IsNullOrEmpty(m_strBenefRib) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_INEXIS", "", p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    '**********GET BENEFICIARY INFO************
                    '*****************************************
                    If ctrlrefonly = 0 Then
                        'Read beneficiary info from BENEF_TMP
                        m_sbSQLSyBf.Append("SELECT BENEF_LABEL,BENEF_ADDRESS,BENEF_TOWN,BENEF_BIC_CODE,BENEF_RIB,BENEF_RIB_TYPE,BENEF_BANK_COUNTRY FROM BENEF_TMP WHERE IDTRSVIR = ")
                        ' With CODEBENEFONLY 0, the beneficiary details come from the BENEF_TMP
                        ' row tied to this record's IDTRSVIR. Otherwise they come from the
                        ' registered BENEF row with the same name and entity.
                        m_sbSQLSyBf.Append(p_hashVal.Item("IDTRSVIR").ToString)
                    Else
                        'Read beneficiary info from BENEF
                        m_sbSQLSyBf.Append("SELECT BENEF_LABEL,BENEF_ADDRESS,BENEF_TOWN,BENEF_BIC_CODE,BENEF_RIB,BENEF_RIB_TYPE,BENEF_BANK_COUNTRY FROM BENEF WHERE BENEF_NAME = N'")
                        m_sbSQLSyBf.Append(p_hashVal.Item("PAYE").ToString.Replace("'", "''"))
                        m_sbSQLSyBf.Append("' AND VPNAME = '")
                        m_sbSQLSyBf.Append(Entity_Name)
                        m_sbSQLSyBf.Append("'")
                    End If
                    Try
                        p_oCmd.CommandText = m_sbSQLSyBf.ToString
                        m_rsTmp = p_oCmd.Execute
                        m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
                    Catch ex As Exception
                        m_rsTmp = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vint")
                        ' Unlike most query failures in this routine, this one also sets
                        ' p_blnSuccess to False before leaving.
                        p_blnSuccess = False
                        Exit Sub
                    End Try
                    ' No row leaves m_strValue empty. After the recordset is closed, that leads to
                    ' the IDS_IDENTIFIANT_BA rejection.
                    If m_rsTmp.EOF Then
                        m_strValue = ""
                    Else
                        ' This RIB is compared with the registered one once the SEPA checks and
                        ' field copies are done.
                        m_strValue = m_rsTmp.Fields("BENEF_RIB").Value.ToString
                        '*****************CONTROLES***************
                        '*****************************************
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViPAYMULmode", ""), "SEPA") = 0 Then
                            'Contrôle du pays du bénéficiaire
                            If IsCountryInSEPAZone(m_rsTmp.Fields("BENEF_BANK_COUNTRY").Value.ToString) = False Then
                                ' Reached in SEPA mode, meaning ViPAYMULmode is exactly SEPA, when
                                ' IsCountryInSEPAZone refuses the beneficiary's bank country.
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_ZONE_SEPA", "", p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                ' Exit Try leaves the outer Try, so Finally releases the open
                                ' recordset and the routine ends with p_blnSuccess False.
                                Exit Try
                            Else
                                ' In SEPA mode the beneficiary account must have BENEF_RIB_TYPE 1.
                                ' A NULL type cannot be converted and ends in the outer Catch.
                                If CType(m_rsTmp.Fields("BENEF_RIB_TYPE").Value, Integer) <> 1 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_TYPE_IBAN", "", p_hwdRjFile, "vint")
                                    p_blnSuccess = False
                                    Exit Try
                                Else

                                    'Contrôle BIC du bénéficiare
                                    If m_rsTmp.Fields("BENEF_BIC_CODE").Value Is DBNull.Value OrElse String.IsNullOrEmpty(m_rsTmp.Fields("BENEF_BIC_CODE").Value.ToString) Then
                                        ' A missing or empty beneficiary BIC is allowed unless
                                        ' IsBicMandatory returns True for the Vibiccontrol value
                                        ' (0 passed as the last argument) and the text "DEBTOR".
                                        If IsBicMandatory(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vibiccontrol", 0), "DEBTOR") = True Then
                                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vint")
                                            p_blnSuccess = False
                                            Exit Try
                                        End If
                                    Else
                                        ' A BIC that is present must be exactly 8 or 11 characters
                                        ' long, measured untrimmed. An 8-character code followed
                                        ' by a space counts 9 and is rejected.
                                        If m_rsTmp.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 8 AndAlso m_rsTmp.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 11 Then
                                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vint")
                                            p_blnSuccess = False
                                            Exit Try
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' The label must not exceed the profile limit, and the limit is passed as
                        ' the message parameter. For example, with a limit of 35, a 36-character
                        ' label is rejected with "35" in the report.
                        If Not m_rsTmp.Fields("BENEF_LABEL").Value Is DBNull.Value Then
                            CodeCpteLocale = m_rsTmp.Fields("BENEF_LABEL").Value.ToString
                            If CodeCpteLocale.Length > m_intBeneficiaryMaxLength Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", m_intBeneficiaryMaxLength.ToString, p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If

                        ' Address and town are kept for the US control, which requires at least 3
                        ' characters in each.
                        If Not m_rsTmp.Fields("BENEF_ADDRESS").Value Is DBNull.Value Then
                            CodeBicBnkBenef = m_rsTmp.Fields("BENEF_ADDRESS").Value.ToString
                        End If
                        If Not m_rsTmp.Fields("BENEF_TOWN").Value Is DBNull.Value Then
                            LibBankLocale = m_rsTmp.Fields("BENEF_TOWN").Value.ToString
                        End If

                        ' The bank country and BIC are kept for the US control and for choosing
                        ' between the AE and general economic reason lists.
                        If Not m_rsTmp.Fields("BENEF_BANK_COUNTRY").Value Is DBNull.Value Then
                            m_strBankCountry = m_rsTmp.Fields("BENEF_BANK_COUNTRY").Value.ToString
                        End If
                        If Not m_rsTmp.Fields("BENEF_BIC_CODE").Value Is DBNull.Value Then
                            m_strBankBic = m_rsTmp.Fields("BENEF_BIC_CODE").Value.ToString
                        End If

                    End If
                    ' Reached only when no SEPA check above has left the Try, so the recordset is
                    ' still open here.
                    m_rsTmp.Close()
                    m_rsTmp = Nothing

                    ' An empty value means no beneficiary row was read. Otherwise the RIB read
                    ' must equal the registered m_strBenefRib character for character; a temporary
                    ' RIB that differs in a single digit is rejected under IDS_IDENTIFIANT_BANCA.
                    If String.IsNullOrEmpty(m_strValue) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BA", "", p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        If String.Compare(m_strValue, m_strBenefRib) <> 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BANCA", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    End If

                End If
            Else
                '****************** Get benefRIB & Update BenefTMP
                m_CtrlIIBenefFromVirImp(p_hashVal, m_blnDtoutliers, p_oCmd, p_i, ctrlrib, ctrlbicdeduc, p_hwdRjFile, "vint", m_BenefNonResident, p_hwdRptFile, m_strBankCountry, m_intBeneficiaryMaxLength)
                ' A set flag stops the routine with p_blnSuccess False. No rejection is written by
                ' this routine on that path.
                If m_blnDtoutliers Then
                    p_blnSuccess = False
                    Exit Sub
                Else
                    'DT OUTLIER FLAG is equal to 0

                    If (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViPAYMULmode", ""), "SEPA") = 0) OrElse (GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "VicontrolUSthp", 0) = 1) Then
                        ' The beneficiary is read again only in SEPA mode or when VicontrolUSthp
                        ' is 1, because the SEPA checks and the US control are the only later
                        ' users of these values.
                        m_sbSQLSyBf.Append("SELECT BENEF_LABEL,BENEF_ADDRESS,BENEF_TOWN,BENEF_BANK_COUNTRY,BENEF_RIB_TYPE,BENEF_BIC_CODE,BENEF_RIB FROM BENEF WHERE BENEF_NAME = N'")
                        m_sbSQLSyBf.Append(p_hashVal.Item("PAYE").ToString.Replace("'", "''"))
                        m_sbSQLSyBf.Append("' AND VPNAME = '")
                        m_sbSQLSyBf.Append(Entity_Name)
                        m_sbSQLSyBf.Append("'")
                        Try
                            p_oCmd.CommandText = m_sbSQLSyBf.ToString
                            m_rsTmp = p_oCmd.Execute
                            m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
                        Catch ex As Exception
                            m_rsTmp = Nothing
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End Try
                        ' With no registered row, the SEPA checks are skipped and the beneficiary
                        ' fields stay empty, which the US control will then find too short.
                        If Not m_rsTmp.EOF Then
                            '*****************CONTROLES***************
                            '*****************************************
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViPAYMULmode", ""), "SEPA") = 0 Then
                                'Contrôle du pays du bénéficiaire
                                If IsCountryInSEPAZone(m_rsTmp.Fields("BENEF_BANK_COUNTRY").Value.ToString) = False Then
                                    ' Same SEPA rule as in the registered-beneficiary path: the
                                    ' bank country must be inside the SEPA zone.
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_ZONE_SEPA", "", p_hwdRjFile, "vint")
                                    p_blnSuccess = False
                                    Exit Try
                                Else
                                    ' The account type must be 1 in SEPA mode, exactly as for a
                                    ' registered beneficiary.
                                    If CType(m_rsTmp.Fields("BENEF_RIB_TYPE").Value, Integer) <> 1 Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_TYPE_IBAN", "", p_hwdRjFile, "vint")
                                        p_blnSuccess = False
                                        Exit Try
                                    Else
                                        'Contrôle BIC du bénéficiaire
                                        If m_rsTmp.Fields("BENEF_BIC_CODE").Value Is DBNull.Value OrElse String.IsNullOrEmpty(m_rsTmp.Fields("BENEF_BIC_CODE").Value.ToString) Then
                                            ' An empty BIC passes unless IsBicMandatory returns
                                            ' True for Vibiccontrol and "DEBTOR"; a present BIC
                                            ' must be 8 or 11 characters, untrimmed.
                                            If IsBicMandatory(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vibiccontrol", 0), "DEBTOR") = True Then
                                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vint")
                                                p_blnSuccess = False
                                                Exit Try
                                            End If
                                        Else
                                            If m_rsTmp.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 8 AndAlso m_rsTmp.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 11 Then
                                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vint")
                                                p_blnSuccess = False
                                                Exit Try
                                            End If
                                        End If

                                    End If
                                End If
                            End If

                            ' No label length check is made on this path; the limit was handed to
                            ' m_CtrlIIBenefFromVirImp instead.
                            If Not m_rsTmp.Fields("BENEF_LABEL").Value Is DBNull.Value Then
                                CodeCpteLocale = m_rsTmp.Fields("BENEF_LABEL").Value.ToString
                            End If
                            If Not m_rsTmp.Fields("BENEF_ADDRESS").Value Is DBNull.Value Then
                                CodeBicBnkBenef = m_rsTmp.Fields("BENEF_ADDRESS").Value.ToString
                            End If
                            If Not m_rsTmp.Fields("BENEF_TOWN").Value Is DBNull.Value Then
                                LibBankLocale = m_rsTmp.Fields("BENEF_TOWN").Value.ToString
                            End If

                            If Not m_rsTmp.Fields("BENEF_BANK_COUNTRY").Value Is DBNull.Value Then
                                m_strBankCountry = m_rsTmp.Fields("BENEF_BANK_COUNTRY").Value.ToString
                            End If
                            If Not m_rsTmp.Fields("BENEF_BIC_CODE").Value Is DBNull.Value Then
                                m_strBankBic = m_rsTmp.Fields("BENEF_BIC_CODE").Value.ToString
                            End If
                        End If
                        ' Released on both the found and not-found paths; the SEPA exits above
                        ' rely on Finally instead.
                        m_rsTmp.Close()
                        m_rsTmp = Nothing

                    End If
                End If
            End If

            'control existance of the group of beneficiaries
            m_strValue = p_hashVal.Item("PAYEE_GROUP").ToString
            ' A named group of beneficiaries must exist by label for the entity and must not be
            ' listed in AUTOACCBENE for User_Name. The beneficiary in PAYE is then added to that
            ' group.
            If Not String.IsNullOrEmpty(m_strValue) Then
                m_sbSQLSyBf.Append("Select IDGRP from GRP_BENEF where LIBELLE =N'")
                m_sbSQLSyBf.Append(m_strValue.Replace("'", "''").Trim)
                m_sbSQLSyBf.Append("' and VPNAME='")
                m_sbSQLSyBf.Append(Entity_Name)
                m_sbSQLSyBf.Append("' and IDGRP not in (select IDGRP from AUTOACCBENE where VUNAME='")
                m_sbSQLSyBf.Append(User_Name)
                m_sbSQLSyBf.Append("')")
                Try
                    p_oCmd.CommandText = m_sbSQLSyBf.ToString
                    m_rsTmp = p_oCmd.Execute
                    m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
                Catch ex As Exception
                    m_rsTmp = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vint")
                    Exit Sub
                End Try
                ' An unknown group, or one excluded for the user, rejects the whole record.
                If m_rsTmp.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_GROUPE_DE_BE", "", p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    ' Adds the payee to the group found, using the first IDGRP returned.
                    m_sbSQLSyBf.Append("insert into GRP_BENEF_LIST (IDGRP,VPNAME,BENEF_NAME) values (")
                    m_sbSQLSyBf.Append(m_rsTmp.Fields("IDGRP").Value.ToString)
                    m_sbSQLSyBf.Append(", '")
                    m_sbSQLSyBf.Append(Entity_Name)
                    m_sbSQLSyBf.Append("',N'")
                    m_sbSQLSyBf.Append(p_hashVal.Item("PAYE").ToString.Replace("'", "''"))
                    m_sbSQLSyBf.Append("' )")
                    Try
                        p_oCmd.CommandText = m_sbSQLSyBf.ToString
                        ' adExecuteNoRecords tells ADO that the insert returns no rows, so no
                        ' recordset is built.
                        p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                        m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
                    Catch ex As Exception
                        ' A failed insert does not reject the record. The builder is emptied so
                        ' the next statement does not start with the failed text.
                        m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
                    End Try
                End If
                'close rs
                m_rsTmp.Close()
                ' Closes the group lookup. It is still open on this path because only the
                ' rejection branch exits before this point.
                m_rsTmp = Nothing
            End If


            'verify the payor if autorized for the entity
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vionbehalfof", "NO"), "YES") = 0 Then
                ' With Vionbehalfof YES, a non-empty PAYEUR that differs from DONORDRE after
                ' trimming must exist in SIGN_ENT, and its NONRESIDENT replaces the ordering
                ' party's flag. An empty PAYEUR, or the option being off, copies DONORDRE into
                ' PAYEUR. PAYEUR then decides whose accounts are searched for the debit and fees
                ' accounts.
                m_strValue = p_hashVal.Item("PAYEUR").ToString
                If Not String.IsNullOrEmpty(m_strValue) Then
                    ' Only trimmed values are compared. When they are equal, no lookup is made and
                    ' PAYEUR keeps its text as given.
                    If String.Compare(m_strValue.Trim, p_hashVal.Item("DONORDRE").ToString.Trim) <> 0 Then
                        m_sbSQLSyBf.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                        m_sbSQLSyBf.Append(m_strValue.Replace("'", "''").Trim)
                        m_sbSQLSyBf.Append("'")
                        Try
                            p_oCmd.CommandText = m_sbSQLSyBf.ToString
                            m_rsTmp = p_oCmd.Execute
                            m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
                        Catch ex As Exception
                            m_rsTmp = Nothing
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vint")
                            Exit Sub
                        End Try
                        ' An unknown payer rejects the record under IDS_PAYEUR_INEX.
                        If m_rsTmp.EOF Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYEUR_INEX", "", p_hwdRjFile, "vint")
                            Exit Sub
                        Else
                            ' The payer's flag overwrites the ordering party's, so the declaration
                            ' checks later compare the payer, not DONORDRE, with the beneficiary.
                            Dim m_intNonResident As Integer = CInt(m_rsTmp.Fields("NONRESIDENT").Value)
                            m_strNoneResidentAbr = m_intNonResident.ToString
                            If String.IsNullOrEmpty(m_strNoneResidentAbr) Then
                                m_strNoneResidentAbr = "0"
                            End If
                        End If
                        'close rs
                        m_rsTmp.Close()
                        m_rsTmp = Nothing
                    End If
                Else
                    p_hashVal.Item("PAYEUR") = p_hashVal.Item("DONORDRE").ToString
                End If
            Else
                p_hashVal.Item("PAYEUR") = p_hashVal.Item("DONORDRE").ToString
            End If


            ' VERIFICATION du COMPTE A DEBITER
            m_sbSQLSyBf.Append("Select AGENCE.IDBIC,CODEPAYS,LIBBANK,TYPE_CPTE.TYPE_TRANSACTION,CPTE.FORMAT_COMPTE,CPTE.COMPTE from CPTE,TYPE_CPTE,AGENCE where TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE and VPNAME = '")
            ' Looks for the debit account among PAYEUR's accounts, matching either the exact
            ' COMPTE or CRITERE_ECLATEMENT (the latter against the trimmed input). TYPE_CPTE
            ' supplies TYPE_TRANSACTION, and AGENCE supplies the agency BIC, country and bank
            ' label. Only the first row is read.
            m_sbSQLSyBf.Append(p_hashVal.Item("PAYEUR").ToString.Replace("'", "''"))
            m_sbSQLSyBf.Append("' and (COMPTE=N'")
            m_sbSQLSyBf.Append(p_hashVal.Item("ACCT_FROM").ToString.Replace("'", "''"))
            m_sbSQLSyBf.Append("' OR CRITERE_ECLATEMENT=N'")
            m_sbSQLSyBf.Append(p_hashVal.Item("ACCT_FROM").ToString.Replace("'", "''").Trim)
            m_sbSQLSyBf.Append("')")
            Try
                p_oCmd.CommandText = m_sbSQLSyBf.ToString
                m_rsTmp = p_oCmd.Execute
                m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
            Catch ex As Exception
                m_rsTmp = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vint")
                Exit Sub
            End Try
            If m_rsTmp.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_A_DEBIT", "", p_hwdRjFile, "vint")
                Exit Sub
            Else
                ' ACCT_FROM is replaced by the stored account number, trimmed. A match made on
                ' CRITERE_ECLATEMENT therefore becomes the real account number for the fees
                ' account default, the status update and the VIR insert.
                p_hashVal.Item("ACCT_FROM") = m_rsTmp.Fields("COMPTE").Value.ToString.Trim
                ' Only accounts whose type allows transaction types 2 or 3 can be debited; for
                ' example, a type of 1 is rejected under IDS_CPTDB_TYPE.
                If CInt(m_rsTmp.Fields("TYPE_TRANSACTION").Value.ToString) <> 2 And CInt(m_rsTmp.Fields("TYPE_TRANSACTION").Value.ToString) <> 3 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE", "", p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    ' Country and bank label are trimmed here, so later comparisons with "FR",
                    ' "ES" and BANKEMET see no padding.
                    m_strHostBankCountry = m_rsTmp.Fields("CODEPAYS").Value.ToString.Trim
                    m_strLibHostBank = m_rsTmp.Fields("LIBBANK").Value.ToString.Trim
                    If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViPAYMULmode", ""), "SEPA") = 0 Then
                        'Contrôle du pays du compte à débiter
                        If IsCountryInSEPAZone(m_strHostBankCountry) = False Then
                            ' In SEPA mode the debit account's agency country must lie inside the
                            ' SEPA zone.
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_ZONE_SEPA", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Try
                        Else
                            ' In SEPA mode the debit account must have FORMAT_COMPTE 2.
                            If CType(m_rsTmp.Fields("FORMAT_COMPTE").Value, Integer) <> 2 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE_IBAN", "", p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                Exit Try
                            Else
                                'Contrôle BIC du donneur d'ordre
                                If m_rsTmp.Fields("IDBIC").Value Is DBNull.Value OrElse String.IsNullOrEmpty(m_rsTmp.Fields("IDBIC").Value.ToString) Then
                                    ' A missing agency BIC passes unless IsBicMandatory returns
                                    ' True for Vibiccontrol and "ENTITY".
                                    If IsBicMandatory(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vibiccontrol", 0), "ENTITY") = True Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_AG_CPTE_DEB", "", p_hwdRjFile, "vint")
                                        p_blnSuccess = False
                                        Exit Try
                                    End If
                                Else
                                    'CONTROLE CODEBIC
                                    If m_rsTmp.Fields("IDBIC").Value.ToString.Trim.Length <> 8 AndAlso m_rsTmp.Fields("IDBIC").Value.ToString.Trim.Length <> 11 Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_AG_CPTE_DEB", "", p_hwdRjFile, "vint")
                                        p_blnSuccess = False
                                        Exit Try
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Closes the debit account recordset; the SEPA exits above leave it to Finally.
            m_rsTmp.Close()
            m_rsTmp = Nothing

            'verify if the debited account is opened in the bank emiting
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vialldebitaccount", "NO"), "NO") = 0 Then
                ' With Vialldebitaccount NO, the agency's bank label must equal BANKEMET, both
                ' trimmed, so the debit account must belong to the issuing bank named in the
                ' record.
                If String.Compare(m_strLibHostBank, p_hashVal.Item("BANKEMET").ToString.Trim) <> 0 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DEBITER_NOT_IN_THE_BANK", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
            End If

            ' VERIFICATION BENEFICIAIRE, A SAVOIR S'IL EST INTERNE OU EXTERNE A LA BANQUE
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vibeneficiary", "NO"), "YES") = 0 Then
                ' With Vibeneficiary YES, an empty BENEF_NAME is filled from BENEF_LABEL, cut to a
                ' fixed 35 characters; a 40-character label keeps its first 35. This limit is
                ' fixed and does not follow Vithpnamemaxlength.
                If String.IsNullOrEmpty(p_hashVal.Item("BENEF_NAME").ToString) Then
                    If p_hashVal.Item("BENEF_LABEL").ToString.Length <= 35 Then
                        p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("BENEF_LABEL").ToString
                    Else
                        p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("BENEF_LABEL").ToString.Substring(0, 35)
                    End If
                End If
                m_strValue = p_hashVal.Item("BENEF_NAME").ToString
                ' If the name is still empty, for example because BENEF_LABEL was empty too, the
                ' payee name in PAYE is used.
                If String.IsNullOrEmpty(m_strValue) Then
                    p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("PAYE").ToString
                Else
                    ' A name that differs from PAYE must be another beneficiary registered for the
                    ' entity. The trimmed name is compared with the untrimmed PAYE.
                    If String.Compare(m_strValue.Trim, p_hashVal.Item("PAYE").ToString) <> 0 Then
                        m_sbSQLSyBf.Append("Select BENEF_NON_RESIDENT,BENEF_LABEL from BENEF where BENEF_NAME = N'")
                        m_sbSQLSyBf.Append(m_strValue.Replace("'", "''").Trim)
                        m_sbSQLSyBf.Append("' and VPNAME = '")
                        m_sbSQLSyBf.Append(Entity_Name)
                        m_sbSQLSyBf.Append("'")
                        Try
                            p_oCmd.CommandText = m_sbSQLSyBf.ToString
                            m_rsTmp = p_oCmd.Execute
                            m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
                        Catch ex As Exception
                            m_rsTmp = Nothing
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vint")
                            Exit Sub
                        End Try

                        If m_rsTmp.EOF Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_TIERS_INEXISTANT", "", p_hwdRjFile, "vint")
                            Exit Sub
                        Else
                            ' The other beneficiary's label must fit the same limit as the
                            ' payee's; a NULL label reads as empty and passes.
                            If m_rsTmp.Fields("BENEF_LABEL").Value.ToString.Length > m_intBeneficiaryMaxLength Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", m_intBeneficiaryMaxLength.ToString, p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                        'close rs
                        m_rsTmp.Close()
                        m_rsTmp = Nothing
                    End If
                End If
            Else
                ' With the option off, BENEF_NAME is overwritten with PAYE whatever the input
                ' held.
                p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("PAYE").ToString
            End If


            'Verification BANQUE INTERMEDIAIRE
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viintermediary", "NO"), "YES") = 0 Then
                'BIC code
                If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viintermediarybic", "NO") = "YES" Then
                    ' The intermediary BIC may be empty; otherwise its length must be 8 or 11. For
                    ' example, 9 characters are rejected and 0 characters pass.
                    m_strValue = p_hashVal.Item("INT_BANK_BIC_CODE").ToString
                    If m_strValue.Length > 0 AndAlso m_strValue.Length <> 8 And m_strValue.Length <> 11 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_CODE_", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                End If

                'Coordonnées
                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viintermediaryadress", "NO"), "YES") = 0 Then
                    ' With the address option on, COORDONES may hold up to 140 characters. With
                    ' the option off, it is emptied.
                    If p_hashVal.Item("COORDONES").ToString.Length > 140 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_COO", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                Else
                    p_hashVal.Item("COORDONES") = ""
                End If

                'Code pays de la banque intermediaire
                m_strValue = p_hashVal.Item("BANK_INTER_COUNTRY_CODE").ToString
                ' A non-empty intermediary country is checked with IsCountryCode only when
                ' Vibkintercountry is YES. In every other case the field is emptied.
                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vibkintercountry", "NO"), "YES") = 0 And m_strValue.Length > 0 Then
                    If IsCountryCode(m_strValue) = False Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_PAYS_BANQUE_INTERMEDIAIRE_INCONNU", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                Else
                    p_hashVal.Item("BANK_INTER_COUNTRY_CODE") = ""
                End If

            End If

            'VERIFICATION REFERENCE 16
            m_strValue = p_hashVal.Item("REFERENCE").ToString
            ' Reference limit from Vireference, with 16 passed as the last argument.
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vireference", 16)
            ' With a positive limit the reference is required. For example, with a limit of 16, an
            ' empty reference and a 17-character one are both rejected. With a limit of 0, the
            ' first test passes an empty reference, but the length test then rejects any non-empty
            ' one.
            If (m_lValMax > 0) And (String.IsNullOrEmpty(m_strValue) = True) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_N", "", p_hwdRjFile, "vint")
                Exit Sub
            End If
            If m_strValue.Length > m_lValMax Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_RE", m_lValMax.ToString, p_hwdRjFile, "vint")
                Exit Sub
            End If
            '*****************

            'VERIFICATION REFERENCE BENEFICIAIRE
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vibeneficiaryreference", 0)
            m_strValue = p_hashVal.Item("REFERENCE_BENEF").ToString
            ' A beneficiary reference longer than Vibeneficiaryreference is rejected, and
            ' p_blnSuccess is set False; with the limit at 0, any non-empty reference fails.
            If m_strValue.Length > m_lValMax Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_BENEF_CTRLERR", m_lValMax.ToString, p_hwdRjFile, "vint")
                p_blnSuccess = False
                Exit Sub
            End If
            '****************************

            'VERIFICATION MONTANT
            m_strValue = p_hashVal.Item("AMOUNT").ToString
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viamount", 0)
            If String.IsNullOrEmpty(m_strValue) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_", "", p_hwdRjFile, "vint")
                Exit Sub
            Else
                ' The amount is parsed with NumberStyles.Any in the current culture, which allows
                ' signs, thousands separators and currency symbols. It is then re-written with
                ' ToString in the same culture. Under a culture using "." as decimal separator,
                ' "0012.50" becomes 12.5 and then "12.5", whose length of 4 is compared with
                ' Viamount.
                If Not Double.TryParse(m_strValue, NumberStyles.Any, CultureInfo.CurrentCulture, m_dblValue) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
                m_strValue = m_dblValue.ToString
                If m_strValue.Length > m_lValMax Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MO", m_lValMax.ToString, p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    ' IsValidAmount judges the re-written text, not the original input.
                    If IsValidAmount(m_strValue) = False Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                End If
            End If
            ' Vérification du montant maximum par rapport à la devise
            ' Appel de la fonction centralisée
            ' le code résultat vaut 0 -> pas d'erreur, le montant maximum
            ' n'est pas défini

            ' Code réultat vaut 1 -> montant maximum supérieur,
            ' Le message Erreur "IDS_PAY_MONT_SUP_PAYS" est affiché
            ' Le code résultat vaut 2 -> montant maximum supérieur,
            ' Le message Erreur "IDS_PAY_MONT_SUP" est affiché
            m_CodeResult = m_CtrlMaxAmount(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Videfaultmaxamount", 0), p_hashVal.Item("BANKEMET").ToString, p_oCmd, p_hashVal.Item("AMOUNT").ToString)
            ' m_CtrlMaxAmount receives the Videfaultmaxamount option, the issuing bank, the shared
            ' command and the original AMOUNT text rather than the re-written one. Results other
            ' than 1 and 2 let the record continue.
            If (m_CodeResult = 1) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_MONT_SUP_PAYS", "", p_hwdRjFile, "vint")
                p_blnSuccess = False
                Exit Sub
            ElseIf (m_CodeResult = 2) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_MONT_SUP", "", p_hwdRjFile, "vint")
                p_blnSuccess = False
                Exit Sub
            End If

            'VERIFICATION DEVISE SI OPTION ACTIVE
            m_strValue = p_hashVal.Item("CURRENCY_AMOUNT").ToString
            ' A currency is required and must be accepted by IsCurrencyCode.
            If String.IsNullOrEmpty(m_strValue) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEVISE_NON_", "", p_hwdRjFile, "vint")
                Exit Sub
            Else
                If Not IsCurrencyCode(m_strValue) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DEVISE_", "", p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    ' In SEPA mode only the exact text EUR is accepted; for example, "eur" fails
                    ' the case-sensitive comparison.
                    If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViPAYMULmode", ""), "SEPA") = 0 AndAlso String.Compare(m_strValue, "EUR") <> 0 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CURRENCY_AMOUNT_SEPA", "", p_hwdRjFile, "vint")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    'CR Controle US THP
                    If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "VicontrolUSthp", 0) = 1 Then
                        ' With VicontrolUSthp at 1, a USD transfer, or a beneficiary bank in US,
                        ' needs a label of at least 4 characters and an address and town of at
                        ' least 3 each. A two-letter town is rejected under IDS_AML_ERR3. Fields
                        ' never read from a beneficiary row are empty and fail.
                        If String.Compare(p_hashVal.Item("CURRENCY_AMOUNT").ToString(), "USD") = 0 OrElse String.Compare(m_strBankCountry, "US") = 0 Then
                            If CodeCpteLocale.Length < 4 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AML_ERR1", "", p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If CodeBicBnkBenef.Length < 3 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AML_ERR2", "", p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If LibBankLocale.Length < 3 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AML_ERR3", "", p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If

            ' VERIFICATION DE LA DEVISE DU VIREMENT SI OPTION ACTIVE
            m_strValue = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vicurrencytransfert", "NO")
            ' Vicurrencytransfert decides how MONTANTENDEVT is treated: it is validated when the
            ' option is YES, and otherwise reset or rejected.
            Select Case m_strValue
                Case "YES"
                    m_strValue = p_hashVal.Item("MONTANTENDEVT").ToString
                    ' With the option on, the flag must be exactly "0" or "1", so an empty value
                    ' is rejected too.
                    If (m_strValue <> "1") And (m_strValue <> "0") Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_EXPRESSION_D", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                Case Else
                    ' With the option off, strict control rejects any value other than empty or
                    ' "0"; otherwise the flag is forced to "0".
                    If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("MONTANTENDEVT").ToString)) AndAlso (String.Compare(p_hashVal.Item("MONTANTENDEVT").ToString, "0") <> 0) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_EXPRESSION_DU", "", p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        p_hashVal.Item("MONTANTENDEVT") = "0"
                    End If
            End Select

            ' VERIFICATION DES DATES
            m_strValue = p_hashVal.Item("OP_DATE").ToString
            ' An execution date is required and must pass IsValidDate before the shared date
            ' checks run.
            If String.IsNullOrEmpty(m_strValue) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_DEXECUTION", "", p_hwdRjFile, "vint")
                Exit Sub
            Else
                If IsValidDate(m_strValue) = False Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    ' appel de la fonction centralisé pour traiter l'ensemble
                    ' des contrôles concernant les dates (avec ou sans BDC)
                    If m_CtrlOpDate(m_strValue, p_oCmd, p_hashVal, p_i, p_hwdRjFile, "vint") Then
                        ' m_CtrlOpDate returns True when the date fails its checks. The routine
                        ' then stops with p_blnSuccess False and writes no rejection of its own.
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            End If

            m_strValue = p_hashVal.Item("VAL_DATE").ToString
            ' No emptiness test comes before this check, so an empty value date is judged by
            ' IsValidDate alone.
            If IsValidDate(m_strValue) = False Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_VALDATE", "", p_hwdRjFile, "vint")
                p_blnSuccess = False
                Exit Sub
            End If
            ' verify reason
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vireason", 0)
            m_strValue = p_hashVal.Item("MOTIF").ToString
            ' An empty reason is rejected only when Vireasonmandatory is exactly YES.
            If (String.IsNullOrEmpty(m_strValue) = True) Then
                If (GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vireasonmandatory", "NO") = "YES") Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_OBLIG", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
            Else
                ' A reason that is given must fit within Vireason; with that limit at 0, any
                ' reason is rejected.
                If m_strValue.Length > m_lValMax Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MOT", m_lValMax.ToString, p_hwdRjFile, "vint")
                    Exit Sub
                End If
            End If

            'controles uniquement pour le forfait = à Oui
            If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifees", "NO") = "YES" Then
                ' verify imputing fees
                m_strValue = p_hashVal.Item("IMP_FRAIS").ToString
                ' With Vifees YES, a fee allocation code is required.
                If (String.IsNullOrEmpty(m_strValue) = True) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DE", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
                ' Each allowed code is enabled by its own option, and any option value other than
                ' NO enables it. For example, "2" needs Vifeespayee, while "4" and unknown codes
                ' are rejected. Only the "5" rejection sets p_blnSuccess False.
                Select Case m_strValue
                    Case "1"
                        If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifeespayor", "NO") = "NO" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Case "2"
                        If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifeespayee", "NO") = "NO" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Case "3"
                        If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifeesshare", "NO") = "NO" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Case "5"
                        If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifeesagreement", "NO") = "NO" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case Else
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vint")
                        Exit Sub
                End Select
            Else
                ' With Vifees off, strict control rejects any given code. Otherwise the code is
                ' forced to "0", which also fills an empty value.
                If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("IMP_FRAIS").ToString)) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES_", "", p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    p_hashVal.Item("IMP_FRAIS") = "0"
                End If
            End If
            'fin des controles pour le forfait egal à Oui

            ' verify fees account
            If (String.Compare(p_hashVal.Item("IMP_FRAIS").ToString, "0") <> 0) Then
                ' At this point, with Vifees off, IMP_FRAIS is "0"; with Vifees on, it is one of
                ' "1", "2", "3" or "5".
                m_strValue = p_hashVal.Item("FRAIS_ACCOUNT").ToString
                Select Case p_hashVal.Item("IMP_FRAIS").ToString
                    ' Codes "1" and "3" take an optional fees account. When it is empty, it
                    ' defaults to the resolved debit account. When it differs from that account,
                    ' it must be an exact COMPTE of PAYEUR; the CRITERE_ECLATEMENT column is not
                    ' searched here.
                    Case "1", "3"
                        If String.IsNullOrEmpty(m_strValue) = True Then
                            p_hashVal.Item("FRAIS_ACCOUNT") = p_hashVal.Item("ACCT_FROM").ToString
                        Else
                            If String.Compare(p_hashVal.Item("ACCT_FROM").ToString, m_strValue) <> 0 Then
                                m_sbSQLSyBf.Append("Select COMPTE from CPTE where VPNAME = '")
                                m_sbSQLSyBf.Append(p_hashVal.Item("PAYEUR").ToString.Replace("'", "''"))
                                m_sbSQLSyBf.Append("' and COMPTE=N'")
                                m_sbSQLSyBf.Append(m_strValue.Replace("'", "''"))
                                m_sbSQLSyBf.Append("'")
                                Try
                                    p_oCmd.CommandText = m_sbSQLSyBf.ToString
                                    m_rsTmp = p_oCmd.Execute
                                    m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
                                Catch ex As Exception
                                    m_rsTmp = Nothing
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vint")
                                    Exit Sub
                                End Try
                                If m_rsTmp.EOF Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DE_FRAIS_A", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If
                                'close rs
                                m_rsTmp.Close()
                                m_rsTmp = Nothing
                            End If
                        End If
                    Case Else
                        ' Codes "2" and "5" accept no fees account at all.
                        If Not String.IsNullOrEmpty(m_strValue) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DE_FRAIS", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                End Select
            Else
                ' With no fee allocation, a fees account must not be given.
                If Not String.IsNullOrEmpty(p_hashVal.Item("FRAIS_ACCOUNT").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DE_FRAIS_M", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
            End If

            ' verify purpose
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinality", "NO"), "YES") = 0 Then
                ' With Vifinality YES, each purpose code is enabled by its own option, and any
                ' value other than NO enables it. For example, "32" passes only when
                ' Vifinalitydivi is not NO. Empty and unknown codes are rejected.
                m_strValue = p_hashVal.Item("FINALITY").ToString
                Select Case m_strValue
                    Case "1"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitysalary", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "3"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitypension", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "11"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalityothers", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "30"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitycash", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "31"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitycort", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "32"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitydivi", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "33"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalityhedg", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "34"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalityintc", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "35"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalityinte", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "36"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalityloan", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "37"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitysecu", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "38"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalityssbe", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "39"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitytaxs", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "40"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitytrad", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "41"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalityvatx", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "42"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitywhld", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "43"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitygovt", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "44"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifinalitysupp", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case Else
                        ' Every purpose rejection in this Select, including this one, sets
                        ' p_blnSuccess False.
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vint")
                        p_blnSuccess = False
                        Exit Sub
                End Select
            Else
                ' With Vifinality off, the purpose is forced to "0" whatever the input held.
                p_hashVal.Item("FINALITY") = "0"
            End If

            ' verify payment method
            If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vipaymentmode", "NO") = "YES" Then
                ' With Vipaymentmode YES, a payment method is required. "1", "2", "3" and "13" are
                ' each tied to their own option, and any other code is rejected.
                m_strValue = p_hashVal.Item("REG_MODE").ToString
                If (String.IsNullOrEmpty(m_strValue) = True) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGL", "", p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    Select Case m_strValue
                        Case "1"
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vipaymentmodest", "NO"), "NO") = 0 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vint")
                                Exit Sub
                            End If
                        Case "2"
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vipaymentmodechqour", "NO"), "NO") = 0 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vint")
                                Exit Sub
                            End If
                        Case "3"
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vipaymentmodechqben", "NO"), "NO") = 0 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vint")
                                Exit Sub
                            End If
                        Case "13"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vipaymentmodemisd", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case Else
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vint")
                            Exit Sub
                    End Select
                End If
            Else
                ' Forcing "0" here means the combination checks below, which look for methods "2"
                ' or "3", cannot fire when the option is off.
                p_hashVal.Item("REG_MODE") = "0"
            End If

            'verify if prior foreign currency purchase
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viachatdevises", "NO")
                Case "YES"
                    ' With Viachatdevises YES, the prior-purchase flag must be exactly "0" or "1".
                    m_strValue = p_hashVal.Item("ACHAT_PREALABLE").ToString
                    If (m_strValue <> "0") And (m_strValue <> "1") Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ACHAT_DE_DEV", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                Case Else
                    ' With the option off and strict control disabled, the flag is left unchanged.
                    ' A "1" therefore still triggers the reference, date and rate checks below.
                    If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("ACHAT_PREALABLE").ToString)) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ACHAT_DE_DE", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
            End Select
            ' A prior purchase ("1") allows a contract reference up to Viachatdevisesreference.
            ' Any other flag, including empty, forbids one.
            Select Case p_hashVal.Item("ACHAT_PREALABLE").ToString
                Case "1"
                    m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viachatdevisesreference", 0)
                    If p_hashVal.Item("REF_CONTRACTCHANGE").ToString.Length > m_lValMax Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_REFER", m_lValMax.ToString, p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                Case Else
                    If Not String.IsNullOrEmpty(p_hashVal.Item("REF_CONTRACTCHANGE").ToString) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_CON", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
            End Select
            Select Case p_hashVal.Item("ACHAT_PREALABLE").ToString
                Case "1"
                    ' The purchase date is optional, but when it is given it must pass
                    ' IsValidDate.
                    m_strValue = p_hashVal.Item("DATE_ACHAT").ToString
                    If (String.IsNullOrEmpty(m_strValue) = False) Then
                        If IsValidDate(m_strValue) = False Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE_D", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    End If
                Case Else
                    ' Without a prior purchase, a purchase date is rejected.
                    If Not String.IsNullOrEmpty(p_hashVal.Item("DATE_ACHAT").ToString) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_DACHAT_", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
            End Select
            Select Case p_hashVal.Item("ACHAT_PREALABLE").ToString
                Case "1"
                    m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vitauxdechange", 0)
                    ' With a prior purchase, the rate must parse in the current culture. Its
                    ' re-written text must fit Vitauxdechange, so an empty rate fails the parse
                    ' and is rejected.
                    If Not Double.TryParse(p_hashVal.Item("TAUX_CHANGE").ToString, NumberStyles.Any, CultureInfo.CurrentCulture, m_dblValue) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TAUX_DE_CHANG", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                    m_strValue = m_dblValue.ToString
                    If m_strValue.Length > m_lValMax Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TA", m_lValMax.ToString, p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        ' Commas become dots before IsValidRate. Under a culture using "," as
                        ' decimal separator, 1.2345 is written "1,2345" and checked as "1.2345".
                        If IsValidRate(m_strValue.Replace(",", ".")) = False Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TAUX_DE_CHANG", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    End If
                Case Else
                    ' Without a prior purchase, any given rate is rejected.
                    If Not String.IsNullOrEmpty(p_hashVal.Item("TAUX_CHANGE").ToString) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TAUX_DE_CHANGE", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
            End Select

            'Ajout des nouvelles réferences facture
            'Réference de la facture
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viinvoiceref", 0)
            ' An invoice reference that is given must fit Viinvoiceref.
            m_strValue = p_hashVal.Item("INVOICEREF").ToString
            If Not (String.IsNullOrEmpty(m_strValue)) Then
                If (m_strValue.Length > m_lValMax) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_REFERENCE_FACTURE", m_lValMax.ToString, p_hwdRjFile, "vint")
                    Exit Sub
                End If
            End If
            'Détail de la facture
            m_strValue = p_hashVal.Item("INVOICEDETAIL").ToString
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viinvoicesdetail", 0)
            ' An invoice detail longer than Viinvoicesdetail is rejected, and p_blnSuccess is set
            ' False.
            If Not (String.IsNullOrEmpty(m_strValue)) Then
                If (m_strValue.Length > m_lValMax) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_DETAIL_FACTURE", m_lValMax.ToString, p_hwdRjFile, "vint")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If
            'Date de la facture
            If (GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viinvoicedate", "NO") = "YES") Then
                ' With Viinvoicedate YES, an empty invoice date is rejected only under strict
                ' control, and a given date must pass IsValidDate. With the option off, the date
                ' is emptied.
                m_strValue = p_hashVal.Item("INVOICEDATE").ToString
                If (String.IsNullOrEmpty(m_strValue)) Then
                    If (m_blnStrictCtrl = True) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_FACTURE_NON_SAISIE", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                Else
                    If (IsValidDate(m_strValue) = False) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE_FACTURE_INCORRECT", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                End If
            Else
                p_hashVal.Item("INVOICEDATE") = ""
            End If
            'Montant Payé
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viamountpaid", 0)
            ' A positive Viamountpaid enables the paid amount. A value that is given must fit the
            ' limit and pass IsValidAmount on its raw text; it is not parsed and re-written like
            ' AMOUNT. A limit of 0 empties the field.
            If (m_lValMax > 0) Then
                m_strValue = p_hashVal.Item("AMOUNTPAID").ToString
                If Not (String.IsNullOrEmpty(m_strValue)) Then
                    If (m_strValue.Length > m_lValMax) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MONTANT_PAYE_SUPERIEUR_A", m_lValMax.ToString, p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        If (IsValidAmount(m_strValue) = False) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_MONTANT_PAYE_INCORRECT", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If ' end of the test if the sold is wrote like this 10.5
                    End If
                End If
            Else
                p_hashVal.Item("AMOUNTPAID") = ""
            End If
            'Montant d'origine
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vioriginamount", 0)
            ' Same rule for the original amount under Vioriginamount.
            If (m_lValMax > 0) Then
                m_strValue = p_hashVal.Item("ORIGINAMOUNT").ToString
                If Not (String.IsNullOrEmpty(m_strValue)) Then
                    If (m_strValue.Length > m_lValMax) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MONTANT_ORIGINE_SUPERIEUR_A", m_lValMax.ToString, p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        If (IsValidAmount(m_strValue) = False) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_MONTANT_ORIGINE_INCORRECT", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If ' end of the test if the sold is wrote like this 10.5
                    End If
                End If
            Else
                p_hashVal.Item("ORIGINAMOUNT") = ""
            End If
            'Montant de la remise
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vidiscountamount", 0)
            ' Same rule for the discount amount under Vidiscountamount.
            If (m_lValMax > 0) Then
                m_strValue = p_hashVal.Item("DISCOUNTAMOUNT").ToString
                If Not (String.IsNullOrEmpty(m_strValue)) Then
                    If (m_strValue.Length > m_lValMax) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MONTANT_REMISE_SUPERIEUR_A", m_lValMax.ToString, p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        If (IsValidAmount(m_strValue) = False) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_MONTANT_REMISE_INCORRECT", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If ' end of the test if the sold is wrote like this 10.5
                    End If
                End If
            Else
                p_hashVal.Item("DISCOUNTAMOUNT") = ""
            End If

            ' verify if payee alert message is sent
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vipayeenotice", "NO")
                Case "YES"
                    ' With Vipayeenotice YES, the payee alert flag must be "0" or "1", and an
                    ' empty flag becomes "0".
                    m_strValue = p_hashVal.Item("ALERTBENEF").ToString
                    If (String.IsNullOrEmpty(m_strValue) = False) Then
                        If (m_strValue <> "0") And (m_strValue <> "1") Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AVERTISSEME", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("ALERTBENEF") = "0"
                    End If
                Case Else
                    ' With the option off, strict control rejects any given flag. Otherwise the
                    ' flag is forced to "0".
                    If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEF").ToString)) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AVERTISSEMEN", "", p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        p_hashVal.Item("ALERTBENEF") = "0"
                    End If
            End Select
            ' An active alert needs a mode from "1" to "5"; for example, "6" or an empty mode is
            ' rejected under IDS_MODE_AVERTI.
            If (String.Compare(p_hashVal.Item("ALERTBENEF").ToString, "1") = 0) Then
                Select Case p_hashVal.Item("ALERTBENEFMODE").ToString
                    Case "1", "2", "3", "4", "5"
                    Case Else
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_AVERTI", "", p_hwdRjFile, "vint")
                        Exit Sub
                End Select
            Else
                ' Without an active alert, the mode must be empty and is then set to "0". A
                ' supplied "0" is therefore rejected, because it is not empty.
                If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFMODE").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DAVERT", "", p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    p_hashVal.Item("ALERTBENEFMODE") = "0"
                End If
            End If
            ' Any mode other than "0" needs contact details in ALERTBENEFWITH, and mode "0"
            ' forbids them. For example, alert "1", mode "3" and empty details are rejected under
            ' IDS_NUMERO_DAVE.
            If (String.Compare(p_hashVal.Item("ALERTBENEFMODE").ToString, "0") <> 0) Then
                If String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFWITH").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NUMERO_DAVE", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
            Else
                If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFWITH").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NUMERO_DAVER", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
            End If

            ' verify if Bq payee alert message is sent
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vibqpayeenotice", "NO")
                Case "YES"
                    ' The bank alert follows the same three-step rule as the payee alert, using
                    ' the ALERTBENEFBQ fields and Vibqpayeenotice.
                    m_strValue = p_hashVal.Item("ALERTBENEFBQ").ToString
                    If (String.IsNullOrEmpty(m_strValue) = False) Then
                        If (m_strValue <> "0") And (m_strValue <> "1") Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AVERTISSEMENT", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("ALERTBENEFBQ") = "0"
                    End If
                Case Else
                    If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFBQ").ToString)) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AVERTISSEMENT_", "", p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        p_hashVal.Item("ALERTBENEFBQ") = "0"
                    End If
            End Select
            ' An active bank alert needs a mode from "1" to "5".
            If (String.Compare(p_hashVal.Item("ALERTBENEFBQ").ToString, "1") = 0) Then
                Select Case p_hashVal.Item("ALERTBENEFBQMODE").ToString
                    Case "1", "2", "3", "4", "5"
                    Case Else
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_AVERTIS", "", p_hwdRjFile, "vint")
                        Exit Sub
                End Select
            Else
                If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFBQMODE").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DAVERTI", "", p_hwdRjFile, "vint")
                    Exit Sub
                Else
                    p_hashVal.Item("ALERTBENEFBQMODE") = "0"
                End If
            End If
            ' Any bank alert mode other than "0" needs ALERTBENEFBQWITH, and mode "0" forbids it.
            If (String.Compare(p_hashVal.Item("ALERTBENEFBQMODE").ToString, "0") <> 0) Then
                If String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFBQWITH").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NUMERO_DAVERT", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
            Else
                If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFBQWITH").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NUMERO_DAVERTI", "", p_hwdRjFile, "vint")
                    Exit Sub
                End If
            End If

            ' verify if trading order must be registered
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vicorptrade", "NO")
                Case "YES"
                    ' With Vicorptrade YES, REGCONTRAT must be "0" or "1", and an empty value
                    ' becomes "0".
                    m_strValue = p_hashVal.Item("REGCONTRAT").ToString
                    If (String.IsNullOrEmpty(m_strValue) = False) Then
                        If (m_strValue <> "0") And (m_strValue <> "1") Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_D", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("REGCONTRAT") = "0"
                    End If
                Case Else
                    ' With the option off, strict control rejects any given value; otherwise the
                    ' value is forced to "0".
                    If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("REGCONTRAT").ToString)) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_DE", "", p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        p_hashVal.Item("REGCONTRAT") = "0"
                    End If
            End Select

            ' verify if intra-company must be registered (Entreprise amie)
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viintracompanypayment", "NO")
                Case "YES"
                    m_strValue = p_hashVal.Item("REGINCONTRAT").ToString
                    If (String.IsNullOrEmpty(m_strValue) = False) Then
                        If (m_strValue <> "0") And (m_strValue <> "1") Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_P", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("REGINCONTRAT") = "0"
                    End If
                Case Else
                    ' Under strict control, only a value other than "0" is rejected; a given "0"
                    ' is kept as it is. An empty value, or any value without strict control,
                    ' becomes "0".
                    If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("REGINCONTRAT").ToString)) Then
                        If (String.Compare(p_hashVal.Item("REGINCONTRAT").ToString, "0") <> 0) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_PA", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("REGINCONTRAT") = "0"
                    End If
            End Select

            ' verify if pay by offset is used
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viacompenser", "NO")
                Case "YES"
                    ' With Viacompenser YES, the offset flag must be "0" or "1", and an empty flag
                    ' becomes "0".
                    m_strValue = p_hashVal.Item("PAYACOMPENS").ToString
                    If (String.IsNullOrEmpty(m_strValue) = False) Then
                        If (m_strValue <> "0") And (m_strValue <> "1") Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_PAI", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("PAYACOMPENS") = "0"
                    End If
                Case Else
                    ' With the option off and strict control on, any text other than "0" is
                    ' rejected, including an empty one: String.Compare("", "0") is not 0. Without
                    ' strict control the flag is forced to "0".
                    If (m_blnStrictCtrl = True) AndAlso (String.Compare(p_hashVal.Item("PAYACOMPENS").ToString, "0") <> 0) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_PAIE", "", p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        p_hashVal.Item("PAYACOMPENS") = "0"
                    End If
            End Select

            ' verify if pay with execption prioritary
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viexecutionprioritary", "NO")
                Case "YES"
                    ' Priority execution follows the same rule as offset payment, under
                    ' Viexecutionprioritary.
                    m_strValue = p_hashVal.Item("EXECPRIORIT").ToString
                    If (String.IsNullOrEmpty(m_strValue) = False) Then
                        If (m_strValue <> "0") And (m_strValue <> "1") Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_E", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("EXECPRIORIT") = "0"
                    End If
                Case Else
                    ' With the option off and strict control on, an empty priority flag is
                    ' rejected just like a "1".
                    If (m_blnStrictCtrl = True) AndAlso (String.Compare(p_hashVal.Item("EXECPRIORIT").ToString, "0") <> 0) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EX", "", p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        p_hashVal.Item("EXECPRIORIT") = "0"
                    End If
            End Select

            ' verify if pay RTGS
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViexecutionRTGS", "NO")
                Case "YES"
                    ' RTGS execution follows the same rule under ViexecutionRTGS.
                    m_strValue = p_hashVal.Item("EXECRTGS").ToString
                    If (String.IsNullOrEmpty(m_strValue) = False) Then
                        If (m_strValue <> "0") And (m_strValue <> "1") Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EXE", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("EXECRTGS") = "0"
                    End If
                Case Else
                    ' With the option off and strict control on, an empty RTGS flag is rejected as
                    ' well.
                    If (m_blnStrictCtrl = True) AndAlso (String.Compare(p_hashVal.Item("EXECRTGS").ToString, "0") <> 0) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EXEC", "", p_hwdRjFile, "vint")
                        Exit Sub
                    Else
                        p_hashVal.Item("EXECRTGS") = "0"
                    End If
            End Select

            ' verify if direct payment to CCC
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "VidirectpaymentCCC", "NO")
                Case "YES"
                    ' With VidirectpaymentCCC YES, the flag must be "0" or "1", and an empty flag
                    ' becomes "0". Any other option value forces "0" without checking the input.
                    m_strValue = p_hashVal.Item("PAYMENT_CCC").ToString
                    If (String.IsNullOrEmpty(m_strValue) = False) Then
                        If (m_strValue <> "0") And (m_strValue <> "1") Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYMENT_CCC_CTRLERR", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("PAYMENT_CCC") = "0"
                    End If
                Case Else
                    p_hashVal.Item("PAYMENT_CCC") = "0"
            End Select

            ' verification des combinaison d'options
            If (String.Compare(p_hashVal.Item("EXECRTGS").ToString, "1") = 0) And (String.Compare(p_hashVal.Item("PAYACOMPENS").ToString, "1") = 0) Then
                ' By this point the RTGS, offset, priority and alert flags are each "0" or "1",
                ' and REG_MODE is "0" when methods are not checked. The rules below forbid RTGS
                ' with offset, and forbid offset, payee alert, RTGS or priority together with
                ' method "2" or "3".
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_A", "", p_hwdRjFile, "vint")
                Exit Sub
            End If
            If (String.Compare(p_hashVal.Item("PAYACOMPENS").ToString, "1") = 0) And ((String.Compare(p_hashVal.Item("REG_MODE").ToString, "2") = 0) Or (String.Compare(p_hashVal.Item("REG_MODE").ToString, "3") = 0)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_A_", "", p_hwdRjFile, "vint")
                Exit Sub
            End If
            If (String.Compare(p_hashVal.Item("ALERTBENEF").ToString, "1") = 0) And ((String.Compare(p_hashVal.Item("REG_MODE").ToString, "2") = 0) Or (String.Compare(p_hashVal.Item("REG_MODE").ToString, "3") = 0)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_AV", "", p_hwdRjFile, "vint")
                Exit Sub
            End If
            If (String.Compare(p_hashVal.Item("EXECRTGS").ToString, "1") = 0) And ((String.Compare(p_hashVal.Item("REG_MODE").ToString, "2") = 0) Or (String.Compare(p_hashVal.Item("REG_MODE").ToString, "3") = 0)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EXECU", "", p_hwdRjFile, "vint")
                Exit Sub
            End If
            If (String.Compare(p_hashVal.Item("EXECPRIORIT").ToString, "1") = 0) And ((String.Compare(p_hashVal.Item("REG_MODE").ToString, "2") = 0) Or (String.Compare(p_hashVal.Item("REG_MODE").ToString, "3") = 0)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EXECUT", "", p_hwdRjFile, "vint")
                Exit Sub
            End If

            'verify the bilateral instructions
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viinstrbilaterale", 0)
            ' Bilateral instructions that are given must fit Viinstrbilaterale; a limit of 0
            ' rejects any non-empty text.
            m_strValue = p_hashVal.Item("INSTBILAT").ToString
            If Not String.IsNullOrEmpty(m_strValue) Then
                If m_strValue.Length > m_lValMax Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_INS", m_lValMax.ToString, p_hwdRjFile, "vint")
                    Exit Sub
                End If
            End If

            'VERIFICATION REFERENCE DE L'AVIS DE PAIEMENT
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vipmtadviceref", 0)
            ' A positive Vipmtadviceref enables the advice reference, which is rejected with
            ' p_blnSuccess False when too long. A limit of 0 empties it.
            If (m_lValMax > 0) Then
                m_strValue = p_hashVal.Item("AVP_REF").ToString
                If Not String.IsNullOrEmpty(m_strValue) Then
                    If (m_strValue.Length > m_lValMax) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AVP_REF_SUPERIEUR_A", m_lValMax.ToString, p_hwdRjFile, "vint")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            Else
                p_hashVal.Item("AVP_REF") = ""
            End If

            'MODE DE RECUPERATION DE l'AVIS DE PAIEMENT
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vipmtadvicemode", "NO")
                Case "YES"
                    ' With Vipmtadvicemode YES, the advice type decides which advice fields
                    ' survive. An empty type becomes "0" and leaves them all as given.
                    m_strValue = p_hashVal.Item("AVP_MISD_TYPE").ToString
                    If String.IsNullOrEmpty(m_strValue) = False Then
                        Select Case m_strValue
                            Case "0", "1", "2", "3", "5"
                                ' Types "0", "1", "2", "3" and "5" keep the free text and drop the
                                ' name, address and country fields.
                                p_hashVal.Item("AVP_MISD_NAME") = ""
                                p_hashVal.Item("AVP_MISD_ADDR1") = ""
                                p_hashVal.Item("AVP_MISD_ADDR2") = ""
                                p_hashVal.Item("AVP_MISD_ISOPAYS") = ""
                            Case "4"
                                ' Type "4" keeps the name and address fields and drops the free
                                ' text.
                                p_hashVal.Item("AVP_MISD_TEXT") = ""

                            Case Else
                                ' Any other type is rejected, and p_blnSuccess is set False.
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MISDTYPE_CODE_CTRLERR", "", p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                Exit Sub
                        End Select
                    Else
                        p_hashVal.Item("AVP_MISD_TYPE") = "0"
                    End If
                Case Else
                    ' With the option off, the type is reset to "0" and all advice fields are
                    ' emptied.
                    p_hashVal.Item("AVP_MISD_TYPE") = "0"
                    p_hashVal.Item("AVP_MISD_TEXT") = ""
                    p_hashVal.Item("AVP_MISD_NAME") = ""
                    p_hashVal.Item("AVP_MISD_ADDR1") = ""
                    p_hashVal.Item("AVP_MISD_ADDR2") = ""
                    p_hashVal.Item("AVP_MISD_ISOPAYS") = ""
            End Select

            'VERIFICATION REFERENCE DU DOCUMENT
            m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vidocref", 0)
            ' A positive Vidocref enables the document reference, which is rejected with
            ' p_blnSuccess False when too long. A limit of 0 empties it.
            If (m_lValMax > 0) Then
                m_strValue = p_hashVal.Item("DOCREF").ToString
                If Not String.IsNullOrEmpty(m_strValue) Then
                    If (m_strValue.Length > m_lValMax) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DOCREF_ERR", m_lValMax.ToString, p_hwdRjFile, "vint")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            Else
                p_hashVal.Item("DOCREF") = ""
            End If

            ' Outside CRG mode, the record gets generic ECO_MOTIF, COUNTRY, free text, goods and
            ' NIF/NOF/ISIN checks, and the country-specific declaration fields are emptied. In CRG
            ' mode, DIRECT_DECLARANT and the host bank's country choose a country-specific
            ' declaration instead.
            If (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViPAYMULmode", ""), "CRG") <> 0) Then
                'verify if economic reason must be mentioned
                Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viecoreason", "NO")
                    Case "YES"
                        ' The economic reason is checked only when payer and beneficiary residence
                        ' flags differ. For example, payer "0" and beneficiary "1" are checked,
                        ' while "0" and "0" leave ECO_MOTIF as given. An empty beneficiary flag
                        ' cannot be converted by CInt and ends in the outer Catch.
                        If CInt(m_strNoneResidentAbr) <> CInt(m_BenefNonResident) Then
                            m_strValue = p_hashVal.Item("ECO_MOTIF").ToString
                            If Not String.IsNullOrEmpty(m_strValue) Then
                                ' A Spanish debit bank outside SEPA mode uses the Spanish list. A
                                ' French one outside SEPA, with m_IsAeEcoMotif True for the
                                ' beneficiary's bank country and BIC, uses the AE list. All other
                                ' cases use the general list. Each list check also receives
                                ' viopenecoreason.
                                If (String.Compare(m_strHostBankCountry, "ES") = 0) AndAlso (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViPAYMULmode", ""), "SEPA") <> 0) Then
                                    If Not IsEcomotifES(m_strValue, GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "viopenecoreason", "NO")) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vint")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                ElseIf (String.Compare(m_strHostBankCountry, "FR") = 0) AndAlso (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViPAYMULmode", ""), "SEPA") <> 0) AndAlso (m_IsAeEcoMotif(m_strBankCountry, m_strBankBic) = True) Then
                                    If Not IsEcomotifAE(m_strValue, GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "viopenecoreason", "NO")) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vint")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                Else
                                    If Not IsEcomotif(m_strValue, GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "viopenecoreason", "NO")) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vint")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If
                            Else
                                ' An empty reason is stored as an empty string.
                                p_hashVal.Item("ECO_MOTIF") = ""
                            End If
                        End If
                    Case Else
                        ' With Viecoreason off, strict control rejects any given reason. Otherwise
                        ' the reason is emptied.
                        If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("ECO_MOTIF").ToString)) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vint")
                            Exit Sub
                        Else
                            p_hashVal.Item("ECO_MOTIF") = ""
                        End If
                End Select

                ' verify country transaction
                Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vicountry", "NO")
                    Case "YES"
                        m_strValue = p_hashVal.Item("COUNTRY").ToString
                        If Not String.IsNullOrEmpty(m_strValue) Then
                            ' When residence flags differ, a declared country must pass
                            ' IsCountryCode. When they match, the country is emptied; an empty
                            ' country is left alone.
                            If CInt(m_strNoneResidentAbr) <> CInt(m_BenefNonResident) Then
                                If IsCountryCode(m_strValue) = False Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If
                            Else
                                p_hashVal.Item("COUNTRY") = ""
                            End If
                        End If
                    Case Else
                        ' With Vicountry off and strict control disabled, COUNTRY is kept as
                        ' given.
                        If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("COUNTRY").ToString)) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLARA", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                End Select

                ' verify free text
                m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifreetext", 0)
                ' Free text that is given must fit Vifreetext.
                m_strValue = p_hashVal.Item("TEXTELIBRE").ToString
                If (Not String.IsNullOrEmpty(m_strValue)) Then
                    If (m_strValue.Length > m_lValMax) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", m_lValMax.ToString, p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                End If

                ' verify user's declaration
                Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Videclarationgoods", "NO")
                    Case "YES"
                        ' With Videclarationgoods YES, only "0" and "1" are kept, and any other
                        ' value is silently replaced by "0" without a rejection. With the option
                        ' off, the value is always "0".
                        m_strValue = p_hashVal.Item("GOODS_BUY").ToString
                        If Not String.IsNullOrEmpty(m_strValue) Then
                            Select Case m_strValue
                                Case "0", "1"
                                Case Else
                                    p_hashVal.Item("GOODS_BUY") = "0"
                            End Select
                        Else
                            p_hashVal.Item("GOODS_BUY") = "0"
                        End If
                    Case Else
                        p_hashVal.Item("GOODS_BUY") = "0"
                End Select
                m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Videclarationnif", 0)
                ' A positive Videclarationnif enables NIF, which is rejected with p_blnSuccess
                ' False when too long. A limit of 0 empties it.
                If (m_lValMax > 0) Then
                    m_strValue = p_hashVal.Item("NIF").ToString
                    If Not String.IsNullOrEmpty(m_strValue) Then
                        If (m_strValue.Length > m_lValMax) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DECLARATION_NIF_CTRLERR", m_lValMax.ToString, p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                Else
                    p_hashVal.Item("NIF") = ""
                End If
                m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Videclarationnof", 0)
                ' Same rule for NOF under Videclarationnof.
                If (m_lValMax > 0) Then
                    m_strValue = p_hashVal.Item("NOF").ToString
                    If Not String.IsNullOrEmpty(m_strValue) Then
                        If (m_strValue.Length > m_lValMax) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DECLARATION_NOF_CTRLERR", m_lValMax.ToString, p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                Else
                    p_hashVal.Item("NOF") = ""
                End If

                m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Videclarationisin", 0)
                ' Same rule for ISIN under Videclarationisin.
                If (m_lValMax > 0) Then
                    m_strValue = p_hashVal.Item("ISIN").ToString
                    If Not String.IsNullOrEmpty(m_strValue) Then
                        If (m_strValue.Length > m_lValMax) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DECLARATION_ISIN_CTRLERR", m_lValMax.ToString, p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                Else
                    p_hashVal.Item("ISIN") = ""
                End If

                ' Direct declaration applies only in CRG mode, so it is set to "0" here.
                p_hashVal.Item("DIRECT_DECLARANT") = "0"

                ' Only AMOUNT1 and DATE1 are emptied for series 1, because the loop below starts
                ' at 2. MOTIF_ECO1, COUNTRY and TEXTELIBRE keep their values.
                p_hashVal.Item("AMOUNT1") = ""
                p_hashVal.Item("DATE1") = ""
                ' For m_i = 2 the keys emptied are MOTIF_ECO2, AMOUNT2 and DATE2, and so on up to
                ' 12.
                For m_i = 2 To 12
                    p_hashVal.Item("MOTIF_ECO" & m_i.ToString) = ""
                    p_hashVal.Item("AMOUNT" & m_i.ToString) = ""
                    p_hashVal.Item("DATE" & m_i.ToString) = ""
                Next
                p_hashVal.Item("ID_LZB") = ""
                p_hashVal.Item("BRANCH_ID_LZB") = ""
                p_hashVal.Item("PAYOR_ID_LZB") = ""
                p_hashVal.Item("BUY_TEXT") = ""
                p_hashVal.Item("BUY_CODE") = ""
                p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                p_hashVal.Item("BUY_AMOUNT") = ""
                p_hashVal.Item("SELL_TEXT") = ""
                p_hashVal.Item("SELL_CODE") = ""
                p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                p_hashVal.Item("SELL_AMOUNT") = ""
                p_hashVal.Item("STOCKING_PLACE") = ""
                p_hashVal.Item("SELL_PLACE") = ""
                p_hashVal.Item("EXPIRATION_DATE") = ""
                p_hashVal.Item("ACTION_TYPE") = ""
                p_hashVal.Item("ACTION_CODE") = ""
                p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""

            Else
                ' verify user's direct declaration
                Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Videcdirect", "NO")
                    Case "YES"
                        ' With Videcdirect YES, DIRECT_DECLARANT must be "0" or "1", and an empty
                        ' value becomes "0". With the option off it is forced to "0".
                        m_strValue = p_hashVal.Item("DIRECT_DECLARANT").ToString
                        If Not String.IsNullOrEmpty(m_strValue) Then
                            If (String.Compare(m_strValue, "0") <> 0) AndAlso (String.Compare(m_strValue, "1") <> 0) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_VALEUR_DECLARANT_DIRECT_INCORRECTE", "", p_hwdRjFile, "vint")
                                Exit Sub
                            End If
                        Else
                            p_hashVal.Item("DIRECT_DECLARANT") = "0"
                        End If
                    Case Else
                        p_hashVal.Item("DIRECT_DECLARANT") = "0"
                End Select

                ' For a non-direct declarant ("0"), the checks depend on the debit bank's country:
                ' FR, ES, BE, DE, NL, or free text only for the rest. A direct declarant ("1") has
                ' every declaration field emptied at the end.
                If String.Compare(p_hashVal.Item("DIRECT_DECLARANT").ToString, "0") = 0 Then
                    If String.Compare(m_strHostBankCountry, "FR") = 0 Then
                        Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viecoreason", "NO")
                            Case "YES"
                                ' In CRG mode the French choice between the AE list and the
                                ' general list depends only on m_IsAeEcoMotif, with no SEPA
                                ' condition.
                                If CInt(m_strNoneResidentAbr) <> CInt(m_BenefNonResident) Then
                                    m_strValue = p_hashVal.Item("MOTIF_ECO1").ToString
                                    If Not String.IsNullOrEmpty(m_strValue) Then
                                        If m_IsAeEcoMotif(m_strBankCountry, m_strBankBic) = True Then
                                            If IsEcomotifAE(m_strValue, GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "viopenecoreason", "NO")) = False Then
                                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vint")
                                                Exit Sub
                                            End If
                                        Else
                                            If IsEcomotif(m_strValue, GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "viopenecoreason", "NO")) = False Then
                                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vint")
                                                Exit Sub
                                            End If
                                        End If
                                    Else
                                        ' An empty MOTIF_ECO1 is stored as an empty string.
                                        p_hashVal.Item("MOTIF_ECO1") = ""
                                    End If
                                End If
                            Case Else
                                If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString)) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                Else
                                    p_hashVal.Item("MOTIF_ECO1") = ""
                                End If
                        End Select

                        ' COUNTRY follows the same residence-based rule as outside CRG mode.
                        Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vicountry", "NO")
                            Case "YES"
                                m_strValue = p_hashVal.Item("COUNTRY").ToString
                                If Not String.IsNullOrEmpty(m_strValue) Then
                                    If CInt(m_strNoneResidentAbr) <> CInt(m_BenefNonResident) Then
                                        If IsCountryCode(m_strValue) = False Then
                                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vint")
                                            Exit Sub
                                        End If
                                    Else
                                        p_hashVal.Item("COUNTRY") = ""
                                    End If
                                End If
                            Case Else
                                If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("COUNTRY").ToString)) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLARA", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If
                        End Select

                        ' France keeps MOTIF_ECO1, AMOUNT1, DATE1 and COUNTRY. It empties series 2
                        ' to 12, the German and trade fields, and the free text.
                        For m_i = 2 To 12
                            p_hashVal.Item("MOTIF_ECO" & m_i.ToString) = ""
                            p_hashVal.Item("AMOUNT" & m_i.ToString) = ""
                            p_hashVal.Item("DATE" & m_i.ToString) = ""
                        Next
                        p_hashVal.Item("ID_LZB") = ""
                        p_hashVal.Item("BRANCH_ID_LZB") = ""
                        p_hashVal.Item("PAYOR_ID_LZB") = ""
                        p_hashVal.Item("BUY_TEXT") = ""
                        p_hashVal.Item("BUY_CODE") = ""
                        p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                        p_hashVal.Item("BUY_AMOUNT") = ""
                        p_hashVal.Item("SELL_TEXT") = ""
                        p_hashVal.Item("SELL_CODE") = ""
                        p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                        p_hashVal.Item("SELL_AMOUNT") = ""
                        p_hashVal.Item("STOCKING_PLACE") = ""
                        p_hashVal.Item("SELL_PLACE") = ""
                        p_hashVal.Item("EXPIRATION_DATE") = ""
                        p_hashVal.Item("ACTION_TYPE") = ""
                        p_hashVal.Item("ACTION_CODE") = ""
                        p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                        p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                        p_hashVal.Item("TEXTELIBRE") = ""

                    ElseIf (String.Compare(m_strHostBankCountry, "ES") = 0) Then
                        Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viecoreason", "NO")
                            Case "YES"
                                If CInt(m_strNoneResidentAbr) <> CInt(m_BenefNonResident) Then
                                    m_strValue = p_hashVal.Item("MOTIF_ECO1").ToString
                                    If Not String.IsNullOrEmpty(m_strValue) Then
                                        ' Spain checks MOTIF_ECO1 against the Spanish list when
                                        ' residence flags differ, in CRG mode whether or not SEPA
                                        ' applies.
                                        If IsEcomotifES(m_strValue, GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "viopenecoreason", "NO")) = False Then
                                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vint")
                                            Exit Sub
                                        End If
                                    Else
                                        p_hashVal.Item("MOTIF_ECO1") = ""
                                    End If
                                End If
                            Case Else
                                If (m_blnStrictCtrl = True) AndAlso (Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString)) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                Else
                                    p_hashVal.Item("MOTIF_ECO1") = ""
                                End If
                        End Select
                        ' Spain keeps MOTIF_ECO1, AMOUNT1 and DATE1. Unlike France, it also
                        ' empties COUNTRY along with series 2 to 12, the trade fields and the free
                        ' text.
                        For m_i = 2 To 12
                            p_hashVal.Item("MOTIF_ECO" & m_i.ToString) = ""
                            p_hashVal.Item("AMOUNT" & m_i.ToString) = ""
                            p_hashVal.Item("DATE" & m_i.ToString) = ""
                        Next
                        p_hashVal.Item("COUNTRY") = ""
                        p_hashVal.Item("ID_LZB") = ""
                        p_hashVal.Item("BRANCH_ID_LZB") = ""
                        p_hashVal.Item("PAYOR_ID_LZB") = ""
                        p_hashVal.Item("BUY_TEXT") = ""
                        p_hashVal.Item("BUY_CODE") = ""
                        p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                        p_hashVal.Item("BUY_AMOUNT") = ""
                        p_hashVal.Item("SELL_TEXT") = ""
                        p_hashVal.Item("SELL_CODE") = ""
                        p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                        p_hashVal.Item("SELL_AMOUNT") = ""
                        p_hashVal.Item("STOCKING_PLACE") = ""
                        p_hashVal.Item("SELL_PLACE") = ""
                        p_hashVal.Item("EXPIRATION_DATE") = ""
                        p_hashVal.Item("ACTION_TYPE") = ""
                        p_hashVal.Item("ACTION_CODE") = ""
                        p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                        p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                        p_hashVal.Item("TEXTELIBRE") = ""

                    ElseIf (String.Compare(m_strHostBankCountry, "BE") = 0) Then
                        ' Belgium uses up to ViBEseries series of reason, amount and date. A first
                        ' pass marks which of them hold any data.
                        m_intNbrBeSeries = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViBEseries", 0)
                        For m_i = 1 To m_intNbrBeSeries
                            ' A series counts as filled when any one of its reason, amount or date
                            ' is non-empty. And evaluates all three reads, so all three keys must
                            ' exist.
                            If String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO" & m_i.ToString).ToString) And String.IsNullOrEmpty(p_hashVal.Item("AMOUNT" & m_i.ToString).ToString) And String.IsNullOrEmpty(p_hashVal.Item("DATE" & m_i.ToString).ToString) Then
                                m_blnIsBEseriesFilled(m_i) = False
                            Else
                                m_blnIsBEseriesFilled(m_i) = True
                            End If
                        Next
                        ' ViBEseries is read again for the checking pass. The same profile value
                        ' is expected, so both loops cover the same series.
                        m_intNbrBeSeries = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViBEseries", 0)
                        For m_i = 1 To m_intNbrBeSeries
                            ' Series with no data are skipped entirely, so their amount and date
                            ' requirements do not apply.
                            If m_blnIsBEseriesFilled(m_i) = True Then
                                Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viecoreason", "NO")
                                    Case "YES"
                                        ' Here residence flags are compared as text rather than as
                                        ' numbers.
                                        If String.Compare(m_strNoneResidentAbr, m_BenefNonResident) <> 0 Then
                                            m_strValue = p_hashVal.Item("MOTIF_ECO" & m_i.ToString).ToString
                                            If Not String.IsNullOrEmpty(m_strValue) Then
                                                ' A reason that is given must pass IsEcomotifBLIC.
                                                If IsEcomotifBLIC(m_strValue) = False Then
                                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vint")
                                                    Exit Sub
                                                End If
                                            End If
                                        End If
                                    Case Else
                                        If (m_blnStrictCtrl = True) Then
                                            If Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO" & m_i.ToString).ToString) Then
                                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vint")
                                                Exit Sub
                                            End If
                                        End If
                                End Select
                                ' With ViBEamount YES, each filled series needs an amount that
                                ' passes IsValidAmount.
                                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViBEamount", "NO"), "YES") = 0 Then
                                    m_strValue = p_hashVal.Item("AMOUNT" & m_i.ToString).ToString
                                    If String.IsNullOrEmpty(m_strValue) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    Else
                                        If IsValidAmount(m_strValue) = False Then
                                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vint")
                                            Exit Sub
                                        End If
                                    End If
                                End If
                                ' With ViBEdate YES, each filled series needs a valid date;
                                ' otherwise the series date is emptied.
                                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViBEdate", "NO"), "YES") = 0 Then
                                    m_strValue = p_hashVal.Item("DATE" & m_i.ToString).ToString
                                    If String.IsNullOrEmpty(m_strValue) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_DEXECUTION", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    Else
                                        If IsValidDate(m_strValue) = False Then
                                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "vint")
                                            Exit Sub
                                        End If
                                    End If
                                Else
                                    p_hashVal.Item("DATE" & m_i.ToString) = ""
                                End If
                            End If
                        Next
                        ' Series after the last configured one are emptied: the loop runs m_i from
                        ' ViBEseries to 11 and clears number m_i + 1. With 3 it clears 4 to 12,
                        ' with 0 it clears 1 to 12, and with 12 the test 11 < 11 fails and nothing
                        ' is cleared.
                        If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViBEseries", 0) - 1 < 11 Then
                            For m_i = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "ViBEseries", 0) To 11
                                p_hashVal.Item("MOTIF_ECO" & (m_i + 1).ToString) = ""
                                p_hashVal.Item("AMOUNT" & (m_i + 1).ToString) = ""
                                p_hashVal.Item("DATE" & (m_i + 1).ToString) = ""
                            Next
                        End If
                        ' Belgium empties COUNTRY, the German and trade fields, and the free text,
                        ' keeping only the series data.
                        p_hashVal.Item("COUNTRY") = ""
                        p_hashVal.Item("ID_LZB") = ""
                        p_hashVal.Item("BRANCH_ID_LZB") = ""
                        p_hashVal.Item("PAYOR_ID_LZB") = ""
                        p_hashVal.Item("BUY_TEXT") = ""
                        p_hashVal.Item("BUY_CODE") = ""
                        p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                        p_hashVal.Item("BUY_AMOUNT") = ""
                        p_hashVal.Item("SELL_TEXT") = ""
                        p_hashVal.Item("SELL_CODE") = ""
                        p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                        p_hashVal.Item("SELL_AMOUNT") = ""
                        p_hashVal.Item("STOCKING_PLACE") = ""
                        p_hashVal.Item("SELL_PLACE") = ""
                        p_hashVal.Item("EXPIRATION_DATE") = ""
                        p_hashVal.Item("ACTION_TYPE") = ""
                        p_hashVal.Item("ACTION_CODE") = ""
                        p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                        p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                        p_hashVal.Item("TEXTELIBRE") = ""

                    ElseIf (String.Compare(m_strHostBankCountry, "DE") = 0) Then

                        ' Germany uses only series 1, so series 2 to 12 are emptied before any
                        ' check.
                        For m_i = 2 To 12
                            p_hashVal.Item("MOTIF_ECO" & m_i.ToString) = ""
                            p_hashVal.Item("AMOUNT" & m_i.ToString) = ""
                            p_hashVal.Item("DATE" & m_i.ToString) = ""
                        Next

                        Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viecoreason", "NO")
                            Case "YES"
                                If (String.Compare(m_strNoneResidentAbr, m_BenefNonResident) <> 0) Then
                                    m_strValue = p_hashVal.Item("MOTIF_ECO1").ToString
                                    ' When residence flags differ, a given reason must pass
                                    ' IsEcomotifDE.
                                    If (Not String.IsNullOrEmpty(m_strValue)) AndAlso (IsEcomotifDE(m_strValue) = False) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If

                                End If
                            ' With Viecoreason off, strict control rejects a given MOTIF_ECO1;
                            ' otherwise it stays as given.
                            Case Else
                                If (m_blnStrictCtrl = True) Then
                                    If Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If
                                End If
                        End Select

                        ' The German detail fields are checked only when a reason is present; an
                        ' empty reason empties everything in the Else branch.
                        If (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "") <> 0) Then
                            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vicountry", "NO")
                                Case "YES"
                                    m_strValue = p_hashVal.Item("COUNTRY").ToString
                                    ' A declared country is checked only when it is non-empty and
                                    ' the residence flags differ.
                                    If (Not String.IsNullOrEmpty(m_strValue)) AndAlso (String.Compare(m_strNoneResidentAbr, m_BenefNonResident) <> 0) AndAlso (IsCountryCode(m_strValue) = False) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If

                                Case Else
                                    If (m_blnStrictCtrl = True) Then
                                        If Not String.IsNullOrEmpty(p_hashVal.Item("COUNTRY").ToString) Then
                                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLARA", "", p_hwdRjFile, "vint")
                                            Exit Sub
                                        End If
                                    End If
                            End Select


                            ' The LZB fields have fixed maxima of 2, 3 and 5 characters; for
                            ' example, an ID_LZB of 3 characters is rejected.
                            m_strValue = p_hashVal.Item("ID_LZB").ToString
                            If Not String.IsNullOrEmpty(m_strValue) Then
                                If m_strValue.Length > 2 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "LZB_number", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If
                            End If

                            m_strValue = p_hashVal.Item("BRANCH_ID_LZB").ToString
                            If Not String.IsNullOrEmpty(m_strValue) Then
                                If m_strValue.Length > 3 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "Branchcode_LZB", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If
                            End If

                            m_strValue = p_hashVal.Item("PAYOR_ID_LZB").ToString
                            If Not String.IsNullOrEmpty(m_strValue) Then
                                If m_strValue.Length > 5 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "Payor_LZBnumber", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If
                            End If

                            ' Reason "U" keeps the buying country and amount, checks them when
                            ' given, and empties every other trade field and the free text.
                            If (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "U") = 0) Then
                                m_strValue = p_hashVal.Item("BUY_COUNTRY_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (IsCountryCode(m_strValue) = False) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("BUY_AMOUNT").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (IsValidAmount(m_strValue) = False) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                p_hashVal.Item("BUY_TEXT") = ""
                                p_hashVal.Item("BUY_CODE") = ""
                                p_hashVal.Item("SELL_TEXT") = ""
                                p_hashVal.Item("SELL_CODE") = ""
                                p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                                p_hashVal.Item("SELL_AMOUNT") = ""
                                p_hashVal.Item("STOCKING_PLACE") = ""
                                p_hashVal.Item("SELL_PLACE") = ""
                                p_hashVal.Item("EXPIRATION_DATE") = ""
                                p_hashVal.Item("ACTION_TYPE") = ""
                                p_hashVal.Item("ACTION_CODE") = ""
                                p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                                p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                                p_hashVal.Item("TEXTELIBRE") = ""

                            ElseIf (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "V") = 0) Then
                                ' Reason "V" checks both the buying and selling sides: texts of up
                                ' to 27 characters, codes of up to 9, country codes and amounts.
                                ' It also checks the storage and sale flags as "0" or "1" and the
                                ' expiry date, then empties the free text.
                                m_strValue = p_hashVal.Item("BUY_TEXT").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso m_strValue.Length > 27 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "Buyingside_text", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("BUY_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso m_strValue.Length > 9 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "Buyingside_code", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("BUY_COUNTRY_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (IsCountryCode(m_strValue) = False) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("BUY_AMOUNT").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (IsValidAmount(m_strValue) = False) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("SELL_TEXT").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso m_strValue.Length > 27 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "Sellingside_text", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("SELL_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso m_strValue.Length > 9 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "Sellingside_code", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("SELL_COUNTRY_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (IsCountryCode(m_strValue) = False) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("SELL_AMOUNT").ToString
                                ' Unlike the other fields, the selling amount has no emptiness
                                ' guard. An empty value still goes through the length limit of 14
                                ' and through IsValidAmount.
                                If m_strValue.Length > 14 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "Sellingside_amount", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                If IsValidAmount(m_strValue) = False Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("STOCKING_PLACE").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (m_strValue <> "0") AndAlso (m_strValue <> "1") Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_STOCKAGE_INCORRECT", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("SELL_PLACE").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (m_strValue <> "0") AndAlso (m_strValue <> "1") Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_VENTE_INCORRECT", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("EXPIRATION_DATE").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (IsValidDate(m_strValue) = False) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                p_hashVal.Item("TEXTELIBRE") = ""

                            ElseIf (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "W") = 0) Then
                                ' Reason "W" checks the action type ("0" or "1"), an action code
                                ' of up to 3 characters, the capital origin and destination
                                ' countries, the buying amount, and free text of up to a fixed 140
                                ' characters. It then empties the buy and sell fields other than
                                ' BUY_AMOUNT.
                                m_strValue = p_hashVal.Item("ACTION_TYPE").ToString
                                If (Not String.IsNullOrEmpty(m_strValue)) AndAlso (m_strValue <> "0") AndAlso (m_strValue <> "1") Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_ACTION_INCORRECT", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("ACTION_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (m_strValue.Length > 3) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "Action_code", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("CAPITAL_ORIG_COUNTRY").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (IsCountryCode(m_strValue) = False) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("CAPITAL_DEST_COUNTRY").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (IsCountryCode(m_strValue) = False) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("BUY_AMOUNT").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso (IsValidAmount(m_strValue) = False) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If

                                m_strValue = p_hashVal.Item("TEXTELIBRE").ToString
                                If (Not String.IsNullOrEmpty(m_strValue)) AndAlso (p_hashVal.Item("TEXTELIBRE").ToString.Length > 140) Then
                                    ' The fixed limit of 140 is passed as a number; the other
                                    ' length rejections pass the limit as text.
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", 140, p_hwdRjFile, "vint")
                                    Exit Sub
                                End If
                                p_hashVal.Item("BUY_TEXT") = ""
                                p_hashVal.Item("BUY_CODE") = ""
                                p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                                p_hashVal.Item("SELL_TEXT") = ""
                                p_hashVal.Item("SELL_CODE") = ""
                                p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                                p_hashVal.Item("SELL_AMOUNT") = ""
                                p_hashVal.Item("STOCKING_PLACE") = ""
                                p_hashVal.Item("SELL_PLACE") = ""
                                p_hashVal.Item("EXPIRATION_DATE") = ""
                            End If
                        Else
                            ' An empty German reason empties every declaration field, series 1
                            ' included.
                            For m_i = 1 To 12
                                p_hashVal.Item("MOTIF_ECO" & m_i.ToString) = ""
                                p_hashVal.Item("AMOUNT" & m_i.ToString) = ""
                                p_hashVal.Item("DATE" & m_i.ToString) = ""
                            Next
                            p_hashVal.Item("COUNTRY") = ""
                            p_hashVal.Item("ID_LZB") = ""
                            p_hashVal.Item("BRANCH_ID_LZB") = ""
                            p_hashVal.Item("PAYOR_ID_LZB") = ""
                            p_hashVal.Item("BUY_TEXT") = ""
                            p_hashVal.Item("BUY_CODE") = ""
                            p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                            p_hashVal.Item("BUY_AMOUNT") = ""
                            p_hashVal.Item("SELL_TEXT") = ""
                            p_hashVal.Item("SELL_CODE") = ""
                            p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                            p_hashVal.Item("SELL_AMOUNT") = ""
                            p_hashVal.Item("STOCKING_PLACE") = ""
                            p_hashVal.Item("SELL_PLACE") = ""
                            p_hashVal.Item("EXPIRATION_DATE") = ""
                            p_hashVal.Item("ACTION_TYPE") = ""
                            p_hashVal.Item("ACTION_CODE") = ""
                            p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                            p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                            p_hashVal.Item("TEXTELIBRE") = ""
                        End If

                    ElseIf (String.Compare(m_strHostBankCountry, "NL") = 0) Then
                        Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Viecoreason", "NO")
                            Case "YES"
                                If (String.Compare(m_strNoneResidentAbr, m_BenefNonResident) <> 0) Then
                                    m_strValue = p_hashVal.Item("MOTIF_ECO1").ToString
                                    ' When residence flags differ, a given Dutch reason must pass
                                    ' IsEcomotifNL.
                                    If (Not String.IsNullOrEmpty(m_strValue)) AndAlso (IsEcomotifNL(m_strValue) = False) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If

                                End If
                            Case Else
                                If (m_blnStrictCtrl = True) Then
                                    If Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If
                                End If
                        End Select

                        If (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "") <> 0) Then
                            m_strValue = p_hashVal.Item("PRODUCT_CODE").ToString
                            ' Reason "GO" requires a product code accepted by IsProductCode. "DK"
                            ' drops the product code, and other reasons accept an optional valid
                            ' one.
                            If (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "GO") = 0) Then
                                If (String.IsNullOrEmpty(m_strValue) = False) Then
                                    If IsProductCode(m_strValue) = False Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_CODE_PRODUIT_INVALIDE", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If
                                Else
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_CODE_PRODUIT_INVALIDE", "", p_hwdRjFile, "vint")
                                    Exit Sub
                                End If
                            ElseIf (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "DK") = 0) Then
                                p_hashVal.Item("PRODUCT_CODE") = ""
                            Else
                                If (String.IsNullOrEmpty(m_strValue) = False) Then
                                    If IsProductCode(m_strValue) = False Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_CODE_PRODUIT_INVALIDE", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If
                                End If
                            End If


                            ' For every reason except "GO", the DNB codes have maxima of 4, 8 and
                            ' 2 characters. "TR" requires the trading and goods transit codes, and
                            ' "OV" or "ER" require the record number.
                            If (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "GO") <> 0) Then
                                m_strValue = p_hashVal.Item("DNB_TRADING_TRANSIT_CODE").ToString
                                If (String.IsNullOrEmpty(m_strValue) = False) Then
                                    If m_strValue.Length > 4 Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "DNB_trading_transit_code1", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If
                                Else
                                    If (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "TR") = 0) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "DNB_trading_transit_code2", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If
                                End If

                                m_strValue = p_hashVal.Item("DNB_RECORD_NUMBER_CODE").ToString
                                If (String.IsNullOrEmpty(m_strValue) = False) Then
                                    If m_strValue.Length > 8 Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "DNB_record_number_code1", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If
                                Else
                                    If (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "OV") = 0) Or (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "ER") = 0) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "DNB_record_number_code2", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If
                                End If

                                m_strValue = p_hashVal.Item("DNB_GOODS_TRANSIT_CODE").ToString
                                If (String.IsNullOrEmpty(m_strValue) = False) Then
                                    If m_strValue.Length > 2 Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "DNB_goods_transit_code1", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If
                                Else
                                    If (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "TR") = 0) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "DNB_goods_transit_code2", "", p_hwdRjFile, "vint")
                                        Exit Sub
                                    End If
                                End If
                            Else
                                ' Reason "GO" empties all three DNB codes.
                                p_hashVal.Item("DNB_TRADING_TRANSIT_CODE") = ""
                                p_hashVal.Item("DNB_RECORD_NUMBER_CODE") = ""
                                p_hashVal.Item("DNB_GOODS_TRANSIT_CODE") = ""
                            End If

                            ' The free text limit depends on the reason: 80 characters for "DK",
                            ' Vifreetext for reasons other than "TR" and "SE", while "TR" and "SE"
                            ' have their free text emptied. For example, 81 characters with "DK"
                            ' are rejected.
                            If (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "DK") = 0) Then
                                m_lValMax = 80
                            ElseIf (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "TR") = 0) Or (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "SE") = 0) Then
                                m_lValMax = 40
                            Else
                                m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifreetext", 0)
                            End If

                            If (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "TR") <> 0) And (String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "SE") <> 0) Then
                                m_strValue = p_hashVal.Item("TEXTELIBRE").ToString
                                If Not String.IsNullOrEmpty(m_strValue) AndAlso m_strValue.Length > m_lValMax Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", m_lValMax.ToString, p_hwdRjFile, "vint")
                                    Exit Sub
                                End If
                            Else
                                p_hashVal.Item("TEXTELIBRE") = ""
                            End If

                        Else
                            ' An empty Dutch reason empties every declaration field, series 1
                            ' included.
                            For m_i = 1 To 12
                                p_hashVal.Item("MOTIF_ECO" & m_i.ToString) = ""
                                p_hashVal.Item("AMOUNT" & m_i.ToString) = ""
                                p_hashVal.Item("DATE" & m_i.ToString) = ""
                            Next
                            p_hashVal.Item("COUNTRY") = ""
                            p_hashVal.Item("ID_LZB") = ""
                            p_hashVal.Item("BRANCH_ID_LZB") = ""
                            p_hashVal.Item("PAYOR_ID_LZB") = ""
                            p_hashVal.Item("BUY_TEXT") = ""
                            p_hashVal.Item("BUY_CODE") = ""
                            p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                            p_hashVal.Item("BUY_AMOUNT") = ""
                            p_hashVal.Item("SELL_TEXT") = ""
                            p_hashVal.Item("SELL_CODE") = ""
                            p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                            p_hashVal.Item("SELL_AMOUNT") = ""
                            p_hashVal.Item("STOCKING_PLACE") = ""
                            p_hashVal.Item("SELL_PLACE") = ""
                            p_hashVal.Item("EXPIRATION_DATE") = ""
                            p_hashVal.Item("ACTION_TYPE") = ""
                            p_hashVal.Item("ACTION_CODE") = ""
                            p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                            p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                            p_hashVal.Item("TEXTELIBRE") = ""
                        End If

                    Else

                        ' verify free text
                        m_lValMax = GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "Vifreetext", 0)
                        ' Debit banks in other countries in CRG mode only have their free text
                        ' checked against Vifreetext.
                        m_strValue = p_hashVal.Item("TEXTELIBRE").ToString
                        If Not String.IsNullOrEmpty(m_strValue) Then
                            If (m_strValue.Length > m_lValMax) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", m_lValMax.ToString, p_hwdRjFile, "vint")
                                Exit Sub
                            End If
                        End If

                    End If

                Else
                    ' Declarant is not direct
                    For m_i = 1 To 12
                        ' A direct declarant ("1") has every declaration field emptied, including
                        ' the Dutch product and DNB codes and the free text.
                        p_hashVal.Item("MOTIF_ECO" & m_i.ToString) = ""
                        p_hashVal.Item("AMOUNT" & m_i.ToString) = ""
                        p_hashVal.Item("DATE" & m_i.ToString) = ""
                    Next
                    p_hashVal.Item("COUNTRY") = ""
                    p_hashVal.Item("ID_LZB") = ""
                    p_hashVal.Item("BRANCH_ID_LZB") = ""
                    p_hashVal.Item("PAYOR_ID_LZB") = ""
                    p_hashVal.Item("BUY_TEXT") = ""
                    p_hashVal.Item("BUY_CODE") = ""
                    p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                    p_hashVal.Item("BUY_AMOUNT") = ""
                    p_hashVal.Item("SELL_TEXT") = ""
                    p_hashVal.Item("SELL_CODE") = ""
                    p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                    p_hashVal.Item("SELL_AMOUNT") = ""
                    p_hashVal.Item("STOCKING_PLACE") = ""
                    p_hashVal.Item("SELL_PLACE") = ""
                    p_hashVal.Item("EXPIRATION_DATE") = ""
                    p_hashVal.Item("ACTION_TYPE") = ""
                    p_hashVal.Item("ACTION_CODE") = ""
                    p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                    p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                    p_hashVal.Item("PRODUCT_CODE") = ""
                    p_hashVal.Item("DNB_TRADING_TRANSIT_CODE") = ""
                    p_hashVal.Item("DNB_RECORD_NUMBER_CODE") = ""
                    p_hashVal.Item("DNB_GOODS_TRANSIT_CODE") = ""
                    p_hashVal.Item("TEXTELIBRE") = ""
                End If
            End If

            'record of an import transaction
            m_objDateTime = m_objDateTime.AddSeconds(1)
            ' The class-level clock moves on one second for each stored record and is written as
            ' an ODBC timestamp escape, {ts '...'}, in invariant format. The value keeps
            ' DATE_TIME_CREAT distinct between records, so the read-back below can find the new
            ' row.
            p_hashVal.Item("DATE_TIME_CREAT") = m_objDateTime.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)

            ' Each remaining key in the record becomes a VIR column. Hashtable order is
            ' unspecified, but columns and values are appended together, so they stay paired.
            m_hashEnum = p_hashVal.GetEnumerator
            While m_hashEnum.MoveNext
                ' These keys are kept out of the insert: the temporary transaction id, the group,
                ' NUMTRN, LIB_REMISE and the beneficiary label.
                If String.Compare(m_hashEnum.Key.ToString, "IDTRSVIR") <> 0 AndAlso
                   String.Compare(m_hashEnum.Key.ToString, "PAYEE_GROUP") <> 0 AndAlso
                   String.Compare(m_hashEnum.Key.ToString, "NUMTRN") <> 0 AndAlso
                   String.Compare(m_hashEnum.Key.ToString, "LIB_REMISE") <> 0 AndAlso
                   String.Compare(m_hashEnum.Key.ToString, "BENEF_LABEL") <> 0 Then

                    m_strValue = ""
                    ' The first column and value are written without a leading comma, and later
                    ' ones are preceded by one.
                    If m_sbColumns.Length = 0 Then
                        m_sbColumns.Append(m_hashEnum.Key.ToString)
                    Else
                        m_sbColumns.Append(",")
                        m_sbColumns.Append(m_hashEnum.Key.ToString)
                    End If
                    ' REC_DATE is replaced by the ODBC function {fn now()}, so the database
                    ' supplies the time of insertion.
                    If String.Compare(m_hashEnum.Key.ToString, "REC_DATE") = 0 Then
                        m_strValue = ("{fn now()}")
                    Else
                        If String.Compare(m_hashEnum.Key.ToString, "DATE_TIME_CREAT") = 0 Then
                            ' DATE_TIME_CREAT is already an ODBC timestamp escape, so it is
                            ' inserted as is and not passed to FormatValue.
                            m_strValue = m_hashEnum.Value.ToString
                        Else
                            m_strValue = m_hashEnum.Value.ToString
                            ' Other values go to FormatValue with the column type taken from
                            ' p_hashType. p_hashType must hold an entry for every key that reaches
                            ' this branch, or ToString on the missing entry throws into the outer
                            ' Catch.
                            FormatValue(m_strValue, p_hashType.Item(m_hashEnum.Key.ToString).ToString)
                        End If
                    End If

                    If m_sbValues.Length = 0 Then
                        m_sbValues.Append(m_strValue.ToString)
                    Else
                        m_sbValues.Append(",")
                        m_sbValues.Append(m_strValue.ToString)
                    End If
                End If
            End While
            m_sbSQLSyBf.Append(" INSERT INTO VIR (")
            m_sbSQLSyBf.Append(m_sbColumns.ToString)
            m_sbSQLSyBf.Append(") VALUES (")
            m_sbSQLSyBf.Append(m_sbValues.ToString)
            m_sbSQLSyBf.Append(")")
            p_oCmd.CommandText = m_sbSQLSyBf.ToString
            ' The insert runs without building a recordset. A failure here is not caught locally
            ' and reaches the outer Catch.
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
            ' The new row's key is read back by RANDOM, batch and creation time, and only the
            ' first row returned is read.
            m_sbSQLSyBf.Append("select IDTRSVIR from VIR where RANDOM = ")
            m_sbSQLSyBf.Append(p_hashVal.Item("RANDOM").ToString)
            m_sbSQLSyBf.Append(" AND IDBATCH = ")
            m_sbSQLSyBf.Append(p_lngIdBatch.ToString)
            m_sbSQLSyBf.Append(" AND DATE_TIME_CREAT = ")
            m_sbSQLSyBf.Append(p_hashVal.Item("DATE_TIME_CREAT").ToString)
            p_oCmd.CommandText = m_sbSQLSyBf.ToString
            m_rsTmp = p_oCmd.Execute
            m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
            m_lngIDTRSVIR = CType(m_rsTmp.Fields("IDTRSVIR").Value, Long)
            m_rsTmp.Close()
            m_rsTmp = Nothing
            ' When IDTRSOP is filled, the BENEF_TMP rows tied to the temporary IDTRSVIR are moved
            ' to IDTRSVIRPROD with the new key, and their IDTRSVIR is set to NULL.
            If Not p_hashVal.Item("IDTRSOP").ToString = "" Then
                m_sbSQLSyBf.Append("UPDATE BENEF_TMP SET IDTRSVIR = NULL ,IDTRSVIRPROD = ")
                m_sbSQLSyBf.Append(m_lngIDTRSVIR)
                m_sbSQLSyBf.Append(" WHERE IDTRSVIR = ")
                m_sbSQLSyBf.Append(p_hashVal.Item("IDTRSVIR").ToString)
                p_oCmd.CommandText = m_sbSQLSyBf.ToString
                m_rsTmp = p_oCmd.Execute
                m_sbSQLSyBf.Remove(0, m_sbSQLSyBf.Length)
            End If

            ' The status update receives the new key and the normalised values, including the
            ' resolved debit account and the filled beneficiary name.
            m_UpdateStatus(p_oCmd, CStr(m_lngIDTRSVIR), CStr(p_hashVal.Item("STATUS").ToString), CStr(p_hashVal.Item("ACCT_FROM").ToString), CStr(p_hashVal.Item("AMOUNT").ToString), CStr(p_hashVal.Item("CURRENCY_AMOUNT").ToString), CStr(p_hashVal.Item("OP_DATE").ToString), CStr(p_hashVal.Item("BENEF_NAME").ToString), CStr(p_hashVal.Item("PAYE").ToString), CStr(p_hashVal.Item("OP_DATE_INIT").ToString), "")

            ' With viurldoc at 1, p_blnSuccess is set True first so that the result of
            ' m_CtrlII_urlvir can be read back. A False result stops here, and the VIR row
            ' inserted above is left in place by this routine.
            If GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "viurldoc", 0) = 1 Then
                p_blnSuccess = True
                m_CtrlII_urlvir(p_oCmd, p_hashVal, "vint", m_lngIDTRSVIR, p_hwdRjFile, p_blnSuccess, p_i)
                If p_blnSuccess = False Then
                    Exit Sub
                End If
            End If

            ' control if the invoices are structured
            If (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strHostCode, "viinvoicestructuredmode", "NO"), "YES") = 0) Then
                ' Maps the vx* tag names to the vi* profile keys that m_CtrlII_invoices uses for
                ' structured invoices.
                Dim hashNewTags As New Hashtable
                hashNewTags.Add("vxinvoicelibstructured", "viinvoicelibstructured")
                hashNewTags.Add("vxinvoicerefstructured", "viinvoicerefstructured")
                hashNewTags.Add("vxinvoicedatestructured", "viinvoicedatestructured")
                hashNewTags.Add("vxinvoiceamountstructured", "viinvoiceamountstructured")
                hashNewTags.Add("vxinvoicebenefrefstructured", "viinvoicebenefrefstructured")
                hashNewTags.Add("vxinvoicexmltype", "viinvoicexmltype")
                hashNewTags.Add("vxinvoicexmltypeforpayee", "viinvoicexmltypeforpayee")
                hashNewTags.Add("vxinvoiceaddinfo", "viinvoiceaddinfo")
                hashNewTags.Add("vxurldoc", "viurldoc")
                ' Preset to True so that a False left by m_CtrlII_invoices can be told apart and
                ' stop the routine.
                p_blnSuccess = True
                m_CtrlII_invoices(hashNewTags, p_hashVal, p_oCmd, p_blnSuccess, p_hwdRjFile, p_i, p_lngIdBatch, "vint", m_strHostCode, m_lngIDTRSVIR)
                hashNewTags = Nothing
                If p_blnSuccess = False Then
                    Exit Sub
                End If
            End If
            '**********************************

            p_blnSuccess = True
            ' The success path ends here, and Finally still releases the recordset.
            Exit Sub

        Catch ex As Exception
            ' Unexpected errors are raised as a COM exception prefixed with [3010]. The stack
            ' trace is included only while the class-level WriteStackTrace is False; it is then
            ' set to True, so later failures carry only the message.
            FreeDbContext(m_rsTmp, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3010]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3010]" & ex.Message)
            End If
            Exit Sub
        Finally
            ' Runs on every exit, whether by success, rejection, Exit Try or exception, and
            ' releases whatever recordset m_rsTmp still references.
            FreeDbContext(m_rsTmp, Nothing, Nothing, 0)
            m_hashEnum = Nothing
            m_sbColumns = Nothing
            m_sbValues = Nothing
            m_strValue = Nothing
            m_strHostCode = Nothing
            m_strNoneResidentAbr = Nothing
            m_BenefNonResident = Nothing
            m_strHostBankCountry = Nothing
            m_strLibHostBank = Nothing
            m_strBankCountry = Nothing
            m_strBankBic = Nothing
            CodeCpteLocale = Nothing
            CodeBicBnkBenef = Nothing
            LibBankLocale = Nothing
        End Try
    End Sub


End Class
