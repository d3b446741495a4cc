' Validates one imported domestic transfer record, held in p_hashVal as field name to text,
' against the database and the payment profile, then stores it in VIR. Checks run in a fixed
' order: transaction type, issuing bank, category and profile, ordering party, beneficiary, payer
' and debit account, then the individual fields, and the PROFORMNAME found for the profile keys
' every later GetValueProfilEx setting. Each failed check writes one rejection through
' m_GenXmlRptRejet with a code and the tag vdom, sets p_blnSuccess to False and leaves at once, so
' only the first fault of a record is reported. Many checks normalise p_hashVal in place (defaults
' of "0", cleared fields, the real debit account number), and the final INSERT is built from
' whatever the table then holds. Query errors become rejections; any other exception is raised
' again through RaiseComException with the prefix [3011].
Imports COMMONPAY.Structures
Imports System.Text
Imports System.IO
Imports ADODB
Imports TRANSCODAGELib
Imports System.Runtime.CompilerServices
Imports COMMONPAY
Imports System.Data.SqlClient
Imports COMMONPAY.Enumerations
Partial Public Class ImplIMP : Inherits BASE

#Region "m_CtrlII_vdom: controle des virements ds le format Virement Domestique par bordereau"
    ''' <summary>
    ''' controle des virements ds le format Virement domestique par bordereau
    ''' </summary>
    Private Sub m_CtrlII_vdom(ByRef p_hashType As System.Collections.Hashtable,
                              ByRef p_hashVal As System.Collections.Hashtable,
                              ByRef p_oCmd As ADODB.Command,
                              ByRef p_blnSuccess As Boolean,
                              ByRef p_hwdRjFile As System.IO.StreamWriter,
                              ByRef p_hwdRptFile As System.IO.StreamWriter,
                              ByVal p_i As Integer,
                              ByVal p_lngIdBatch As Long)

        ' One builder holds each SQL statement in turn. Every successful Execute is followed by
        ' Remove(0, Length) so the next statement starts from an empty buffer, and the failure
        ' paths leave the method, so no leftover text can reach a later query.
        Dim m_SbSqlCmd As New System.Text.StringBuilder("", 4096)
        ' m_SbFields and m_SbValues collect the column list and the value list of the final INSERT
        ' INTO VIR; both are filled in the same enumeration step, so column n always pairs with
        ' value n.
        Dim m_SbFields As New System.Text.StringBuilder("", 4096)
        Dim m_SbValues As New System.Text.StringBuilder("", 4096)

        ' m_strVippn is a scratch value reused by almost every check; each section reloads it
        ' before use. The one exception is the beneficiary RIB read from BENEF or BENEF_TMP, which
        ' it keeps until compared with the registered RIB.
        Dim m_strVippn As String = ""
        ' Set from PROFIL_PAY.PROFORMNAME and passed to every GetValueProfilEx call, so no
        ' profile-dependent check can run before the category query has filled it.
        Dim m_strProformName As String = Nothing
        ' Holds the ordering party's NONRESIDENT value as text, replaced by the payer's when a
        ' distinct payer is accepted; the economic motive and declaration country checks compare
        ' it with m_strBenefNonResident through CInt.
        Dim m_strOrgNFsCountry As String = Nothing
        Dim m_strBenefNonResident As String = Nothing
        Dim m_strBenefNFsCountry As String = Nothing
        ' Despite the name, m_strHostCurrCode receives the debit account's trimmed CODEPAYS, a
        ' country code such as FR or DE. m_strHostCountry receives what
        ' GetDeviseCodeFromCountryCode returns for that code and is compared with currency codes
        ' such as CHF.
        Dim m_strHostCurrCode As String = Nothing
        Dim m_strAcctBank As String = Nothing
        Dim m_strBenefRIB As String = Nothing
        Dim m_strHostCountry As String = Nothing
        Dim m_strHostTypeDev As String = Nothing

        Dim m_oRs As ADODB.Recordset = Nothing
        Dim m_enumerator As System.Collections.IDictionaryEnumerator = Nothing
        Dim m_lngIdTrsVir As Long
        ' Option flags read from OPT_IMPORT2 for the record's category, 0 when the column is NULL.
        ' MajautBenef chooses between checking a registered beneficiary and handing it to
        ' m_CtrlIIBenefFromVirImp, CodeBenefOly chooses the table the RIB is re-read from, and the
        ' other two are only passed on to that helper.
        Dim m_intMajautBenef As Integer
        Dim m_intConvRibTiers As Integer
        Dim m_intDeducCodeBic As Integer
        Dim m_intCodeBenefOly As Integer
        ' Urgent and non-urgent motive length limits. They are loaded per debit-account country
        ' only in DB mode with priority enabled, and despite the AU in their names they serve
        ' every country in that list.
        Dim m_intVduAUreason, m_intVdnuAUreason As Integer
        Dim m_intMaxAmount As Integer
        Dim m_intRetMaxAmount As Integer
        ' Maximum beneficiary label length, read from Vdthpnamemaxlength with 35 as the fallback,
        ' and used by both label checks.
        Dim m_intMaxLength As Integer = 0
        Dim m_intRet As Integer
        ' A Double despite its prefix: AMOUNT and AMOUNT_TVA are parsed into it and printed back,
        ' so their length checks measure the normalised text rather than the imported one.
        Dim m_lngAmount As Double
        Try
            ' VIR_TYPE must be exactly "2", the same TYPETRANS value that later filters categories
            ' and profiles; an empty value and a wrong value get different codes. Hashtable.Item
            ' returns Nothing for an absent key and ToString on it then throws into the outer
            ' handler, so the caller must supply every key read in this method.
            m_strVippn = p_hashVal.Item("VIR_TYPE").ToString()
            If String.IsNullOrEmpty(m_strVippn) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSA", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            Else
                If String.Compare(m_strVippn, "2") <> 0 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSAC", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If

            ' verif bank emetteur
            m_strVippn = p_hashVal.Item("BANKEMET").ToString()
            ' The issuing bank named in BANKEMET must exist in ENTITE with TYPE_PARTENAIRE = 1.
            ' Single quotes are doubled so a name with an apostrophe stays inside the SQL literal;
            ' an empty BANKEMET gets its own rejection code.
            If Not String.IsNullOrEmpty(m_strVippn) Then
                m_SbSqlCmd.Append("Select VPNAME from ENTITE where VPNAME = '")
                m_SbSqlCmd.Append(m_strVippn.Trim.Replace("'", "''"))
                m_SbSqlCmd.Append("' and TYPE_PARTENAIRE = 1")
                Try
                    p_oCmd.CommandText = m_SbSqlCmd.ToString
                    ' A database error during Execute is turned into an IDS_ERREUR_DE_R rejection
                    ' carrying the error message, so the failure is reported for this record
                    ' through the reject file instead of being raised. EOF right after Execute
                    ' means no row matched.
                    m_oRs = p_oCmd.Execute
                    m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
                Catch ex As Exception
                    m_oRs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                If m_oRs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMET", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    ' Each recordset is closed and released as soon as its row has been used; the
                    ' Finally block frees whatever is still open on any other way out.
                    m_oRs.Close()
                    m_oRs = Nothing
                End If
            Else
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMETT", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End If

            ' An empty IDCAT is stored back as an empty string; m_SqlNumber turns it into NULL, so
            ' the join condition reads IDCAT=NULL, which SQL never treats as true, and the record
            ' ends with the category rejection.
            If String.IsNullOrEmpty(p_hashVal.Item("IDCAT").ToString()) Then
                p_hashVal.Item("IDCAT") = ""
            End If
            ' One query fetches for the current entity the category, the profile of the issuing
            ' bank, the import options and the BENEF row named by PAYE. Left joins keep the entity
            ' row when BENEF or OPT_IMPORT2 have no match, whose columns then come back NULL. The
            ' WHERE requires PROFIL_PAY.CATEGORIE to equal CAT_TRANS_PAY.IDCAT, so a missing
            ' category or profile removes the row altogether.
            m_SbSqlCmd.Append("SELECT CAT_TRANS_PAY.IDCAT,")
            m_SbSqlCmd.Append("PROFIL_PAY.IDPROFIL,")
            m_SbSqlCmd.Append("PROFIL_PAY.PROFORMNAME,")
            m_SbSqlCmd.Append("OPT_IMPORT2.MAJAUTBENEF,")
            m_SbSqlCmd.Append("OPT_IMPORT2.CONVRIBTIERS,")
            m_SbSqlCmd.Append("OPT_IMPORT2.DEDUCTCODEBIC,")
            m_SbSqlCmd.Append("OPT_IMPORT2.CODEBENEFONLY,")
            m_SbSqlCmd.Append("BENEF.BENEF_NON_RESIDENT,")
            m_SbSqlCmd.Append("BENEF.BENEF_RIB,")
            m_SbSqlCmd.Append("BENEF.BENEF_BANK_COUNTRY")
            m_SbSqlCmd.Append(" FROM ENTITE")
            m_SbSqlCmd.Append(" LEFT OUTER JOIN CAT_TRANS_PAY ON (ENTITE.VPNAME=CAT_TRANS_PAY.VPNAME AND TYPETRANS=2 and IDCAT=")
            m_SbSqlCmd.Append(m_SqlNumber(p_hashVal.Item("IDCAT").ToString()))
            m_SbSqlCmd.Append(")")
            ' The profile is picked by CODEAGENCE equal to the trimmed BANKEMET text and by
            ' TYPETRANS 2, the type VIR_TYPE had to carry.
            m_SbSqlCmd.Append(" LEFT OUTER JOIN PROFIL_PAY ON (PROFIL_PAY.TYPETRANS=2 and ENTITE.VPNAME=PROFIL_PAY.VPNAME AND CODEAGENCE=N'")
            m_SbSqlCmd.Append(p_hashVal.Item("BANKEMET").ToString.Trim.Replace("'", "''"))
            m_SbSqlCmd.Append("')")
            m_SbSqlCmd.Append(" LEFT OUTER JOIN OPT_IMPORT2 ON (ENTITE.VPNAME=OPT_IMPORT2.VPNAME AND OPT_IMPORT2.IDCAT=CAT_TRANS_PAY.IDCAT)")
            m_SbSqlCmd.Append(" LEFT OUTER JOIN BENEF ON (ENTITE.VPNAME=BENEF.VPNAME and BENEF.BENEF_NAME=N'")
            m_SbSqlCmd.Append(p_hashVal.Item("PAYE").ToString.Replace("'", "''").Trim)
            m_SbSqlCmd.Append("')")
            m_SbSqlCmd.Append(" WHERE ENTITE.VPNAME='")
            m_SbSqlCmd.Append(Entity_Name)
            ' Categories listed in AUTOACCTRANS for the current user are excluded, so a user
            ' without access to the category gets the same rejection as for an unknown category.
            m_SbSqlCmd.Append("'AND PROFIL_PAY.CATEGORIE=CAT_TRANS_PAY.IDCAT AND CAT_TRANS_PAY.IDCAT")
            m_SbSqlCmd.Append(" not in (select IDCAT from AUTOACCTRANS where VUNAME='")
            m_SbSqlCmd.Append(User_Name)
            m_SbSqlCmd.Append("')")
            Try
                p_oCmd.CommandText = m_SbSqlCmd.ToString
                m_oRs = p_oCmd.Execute
                m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
            Catch ex As Exception
                m_oRs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End Try
            ' Only the first row is read; any further matching rows are ignored.
            If m_oRs.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            Else
                ' A profile without PROFORMNAME is rejected here because every later setting
                ' lookup needs that name.
                If String.IsNullOrEmpty(m_oRs.Fields("PROFORMNAME").Value.ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAS_DE_PROF", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    m_strProformName = m_oRs.Fields("PROFORMNAME").Value.ToString()
                    ' IDPROFIL is written into p_hashVal so the final insert stores it with the
                    ' VIR row.
                    p_hashVal.Item("IDPROFIL") = m_oRs.Fields("IDPROFIL").Value.ToString()
                    ' DBNull.ToString yields an empty string, so a NULL column, as when no
                    ' OPT_IMPORT2 row matches, maps to 0; any other value goes through CInt.
                    If String.IsNullOrEmpty(m_oRs.Fields("MAJAUTBENEF").Value.ToString()) Then
                        m_intMajautBenef = 0
                    Else
                        m_intMajautBenef = CInt(m_oRs.Fields("MAJAUTBENEF").Value)
                    End If
                    If String.IsNullOrEmpty(m_oRs.Fields("CONVRIBTIERS").Value.ToString()) Then
                        m_intConvRibTiers = 0
                    Else
                        m_intConvRibTiers = CInt(m_oRs.Fields("CONVRIBTIERS").Value)
                    End If
                    If String.IsNullOrEmpty(m_oRs.Fields("DEDUCTCODEBIC").Value.ToString()) Then
                        m_intDeducCodeBic = 0
                    Else
                        m_intDeducCodeBic = CInt(m_oRs.Fields("DEDUCTCODEBIC").Value)
                    End If
                    If String.IsNullOrEmpty(m_oRs.Fields("CODEBENEFONLY").Value.ToString()) Then
                        m_intCodeBenefOly = 0
                    Else
                        m_intCodeBenefOly = CInt(m_oRs.Fields("CODEBENEFONLY").Value)
                    End If
                    ' These beneficiary columns are empty strings when no BENEF row carries the
                    ' PAYE name. BENEF_RIB feeds the RIB comparison, BENEF_BANK_COUNTRY the
                    ' domestic-payment check, and BENEF_NON_RESIDENT the residence comparisons.
                    m_strBenefNonResident = m_oRs.Fields("BENEF_NON_RESIDENT").Value.ToString
                    m_strBenefRIB = m_oRs.Fields("BENEF_RIB").Value.ToString
                    m_strBenefNFsCountry = m_oRs.Fields("BENEF_BANK_COUNTRY").Value.ToString
                End If
                m_oRs.Close()
                m_oRs = Nothing
            End If
            ' Read once from the profile and reused for both beneficiary label checks.
            m_intMaxLength = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdthpnamemaxlength", 35)

            'verif identifiant banque donneur d'ordre 
            m_strVippn = p_hashVal.Item("DONORDRE").ToString()

            ' The ordering party DONORDRE must exist in SIGN_ENT; an empty DONORDRE gets its own
            ' rejection code. Its NONRESIDENT flag becomes the ordering-party residence status
            ' used by the declaration checks.
            If Not String.IsNullOrEmpty(m_strVippn) Then
                m_SbSqlCmd.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                m_SbSqlCmd.Append(m_strVippn.Trim.Replace("'", "''"))
                m_SbSqlCmd.Append("'")
                Try
                    p_oCmd.CommandText = m_SbSqlCmd.ToString
                    m_oRs = p_oCmd.Execute
                    m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
                Catch ex As Exception
                    m_oRs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                If m_oRs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DOR", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    ' The flag goes through CInt and back to text, such as "0" or "1", which the
                    ' residence comparisons parse again.
                    m_intRet = CInt(m_oRs.Fields("NONRESIDENT").Value)
                    m_strOrgNFsCountry = m_intRet.ToString()
                    If String.IsNullOrEmpty(m_strOrgNFsCountry) Then
                        m_strOrgNFsCountry = "0"
                    End If
                    m_oRs.Close()
                    m_oRs = Nothing
                End If
            Else
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DORD", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End If
            ' With MAJAUTBENEF 0 the beneficiary must already be registered and is only checked;
            ' with any other value the import data is handed to m_CtrlIIBenefFromVirImp instead.
            If m_intMajautBenef = 0 Then
                'verifs liees au beneficiaire
                'controle non vide du payee
                If String.IsNullOrEmpty(p_hashVal.Item("PAYE").ToString) Then
                    ' PAYE is required because it is the name every beneficiary lookup uses.
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_NON_RE", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                'controle non vide de l'RIB
                If String.IsNullOrEmpty(m_strBenefRIB) Then
                    ' An empty registered RIB means the category query found no BENEF row named
                    ' PAYE for the entity, or one without RIB, so the beneficiary is reported as
                    ' unknown.
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_INEXIS", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                'verif existance du payee dans la table des beneficiares 
                If m_intCodeBenefOly = 0 Then
                    ' With CODEBENEFONLY 0 the RIB to confirm comes from the BENEF_TMP row tied to
                    ' this import record by IDTRSVIR; otherwise it is re-read from BENEF by name
                    ' for the current entity.
                    m_SbSqlCmd.Append("SELECT BENEF_BIC_CODE,BENEF_RIB,BENEF_RIB_TYPE,BENEF_BANK_COUNTRY,BENEF_LABEL FROM BENEF_TMP WHERE IDTRSVIR = ")
                    m_SbSqlCmd.Append(m_SqlNumber(p_hashVal.Item("IDTRSVIR").ToString))
                Else
                    m_SbSqlCmd.Append("SELECT BENEF_BIC_CODE,BENEF_RIB,BENEF_RIB_TYPE,BENEF_BANK_COUNTRY,BENEF_LABEL FROM BENEF WHERE BENEF_NAME = N'")
                    m_SbSqlCmd.Append(p_hashVal.Item("PAYE").ToString.Replace("'", "''"))
                    m_SbSqlCmd.Append("' AND VPNAME = '")
                    m_SbSqlCmd.Append(Entity_Name)
                    m_SbSqlCmd.Append("'")
                End If

                Try
                    p_oCmd.CommandText = m_SbSqlCmd.ToString
                    m_oRs = p_oCmd.Execute
                    m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
                Catch ex As Exception
                    m_oRs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                ' No row leaves m_strVippn empty, which is rejected once the recordset is closed;
                ' a row puts its BENEF_RIB into m_strVippn for the comparison with the registered
                ' RIB.
                If m_oRs.EOF Then
                    m_strVippn = ""
                Else
                    m_strVippn = m_oRs.Fields("BENEF_RIB").Value.ToString
                    ' In SEPA mode the beneficiary's bank country must pass IsCountryInSEPAZone,
                    ' its RIB type must be 1, and a BIC that is present must have 8 or 11
                    ' characters. A missing BIC is only rejected when IsBicMandatory says the
                    ' Vdbiccontrol setting requires one for the DEBTOR role.
                    If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "SEPA") = 0 Then
                        'verif du pays du benef qui doit appartenir à la zone sepa
                        If Not IsCountryInSEPAZone(m_oRs.Fields("BENEF_BANK_COUNTRY").Value.ToString) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_ZONE_SEPA", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            'verif type de l'RIB
                            If CInt(m_oRs.Fields("BENEF_RIB_TYPE").Value) <> 1 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_TYPE_IBAN", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                'controle du BIC
                                If m_oRs.Fields("BENEF_BIC_CODE").Value Is System.DBNull.Value OrElse String.IsNullOrEmpty(m_oRs.Fields("BENEF_BIC_CODE").Value.ToString) Then
                                    If IsBicMandatory(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdbiccontrol", 0), "DEBTOR") Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vdom")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                ElseIf m_oRs.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 8 AndAlso m_oRs.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 11 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vdom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                            End If

                        End If

                    End If
                    ' A label longer than m_intMaxLength is rejected and the limit is passed as
                    ' the message argument; a NULL label skips the check. Example: with the
                    ' fallback 35, a 36-character label fails.
                    If Not m_oRs.Fields("BENEF_LABEL").Value Is DBNull.Value Then
                        If Not m_oRs.Fields("BENEF_LABEL").Value.ToString.Length <= m_intMaxLength Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", m_intMaxLength.ToString, p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                End If
                m_oRs.Close()
                m_oRs = Nothing
                'controle non vide de l'RIB

                If String.IsNullOrEmpty(m_strVippn) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BANC", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    ' String.Compare is case-sensitive, so the RIB found must equal the registered
                    ' one character for character; a difference in letter case or spacing rejects
                    ' the record.
                    If String.Compare(m_strVippn, m_strBenefRIB) <> 0 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BANCA", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                End If

            Else
                'CreditorAccount est obligatoirement présent dans le cas d’un BulkPayment
                Dim m_blnError As Boolean = False

                ' The helper receives the option flags, the beneficiary's residence, bank country
                ' and label limit, plus the reject and report files, and signals failure only
                ' through m_blnError; no rejection is written here when it fails.
                m_CtrlIIBenefFromVirImp(p_hashVal, m_blnError, p_oCmd, p_i, m_intConvRibTiers, m_intDeducCodeBic, p_hwdRjFile,
                                        "vdom", m_strBenefNonResident, p_hwdRptFile, m_strBenefNFsCountry, m_intMaxLength)
                If m_blnError Then
                    p_blnSuccess = False
                    Exit Sub
                Else
                    'verifications spécifiques pour le paiement SEPA
                    If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "SEPA") = 0 Then
                        ' The SEPA rules for a registered beneficiary are applied again to the
                        ' BENEF row named PAYE as it stands after m_CtrlIIBenefFromVirImp; when no
                        ' such row exists the SEPA checks are skipped.
                        m_SbSqlCmd.Append("SELECT BENEF_BANK_COUNTRY,BENEF_RIB_TYPE,BENEF_BIC_CODE,BENEF_RIB FROM BENEF WHERE BENEF_NAME = N'")
                        m_SbSqlCmd.Append(p_hashVal.Item("PAYE").ToString.Replace("'", "''"))
                        m_SbSqlCmd.Append("' AND VPNAME = '")
                        m_SbSqlCmd.Append(Entity_Name)
                        m_SbSqlCmd.Append("'")
                        Try
                            p_oCmd.CommandText = m_SbSqlCmd.ToString
                            m_oRs = p_oCmd.Execute
                            m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
                        Catch ex As Exception
                            m_oRs = Nothing
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End Try
                        If Not m_oRs.EOF Then
                            'verif du pays du benef qui doit appartenir à la zone sepa
                            If Not IsCountryInSEPAZone(m_oRs.Fields("BENEF_BANK_COUNTRY").Value.ToString) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_ZONE_SEPA", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                'verif type de l'RIB
                                If CInt(m_oRs.Fields("BENEF_RIB_TYPE").Value) <> 1 Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_TYPE_IBAN", "", p_hwdRjFile, "vdom")
                                    p_blnSuccess = False
                                    Exit Sub
                                Else
                                    'controle du BIC
                                    If m_oRs.Fields("BENEF_BIC_CODE").Value Is System.DBNull.Value OrElse String.IsNullOrEmpty(m_oRs.Fields("BENEF_BIC_CODE").Value.ToString) Then
                                        If IsBicMandatory(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdbiccontrol", 0), "DEBTOR") Then
                                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vdom")
                                            p_blnSuccess = False
                                            Exit Sub
                                        End If
                                    ElseIf m_oRs.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 8 AndAlso m_oRs.Fields("BENEF_BIC_CODE").Value.ToString.Length <> 11 Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "vdom")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        m_oRs.Close()
                        m_oRs = Nothing
                    End If
                End If

            End If


            'verif existance du groupe de beneficiaires pour l'entité en cours
            m_strVippn = p_hashVal.Item("PAYEE_GROUP").ToString()
            ' An optional beneficiary group is looked up by its label for the current entity,
            ' leaving out groups listed in AUTOACCBENE for the user; an unknown or inaccessible
            ' group rejects the record.
            If Not String.IsNullOrEmpty(m_strVippn) Then
                m_SbSqlCmd.Append("Select IDGRP from GRP_BENEF where LIBELLE =N'")
                m_SbSqlCmd.Append(m_strVippn.Replace("'", "''").Trim)
                m_SbSqlCmd.Append("' and VPNAME='")
                m_SbSqlCmd.Append(Entity_Name)
                m_SbSqlCmd.Append("' and IDGRP not in (select IDGRP from AUTOACCBENE where VUNAME='")
                m_SbSqlCmd.Append(User_Name)
                m_SbSqlCmd.Append("')")
                Try
                    p_oCmd.CommandText = m_SbSqlCmd.ToString
                    m_oRs = p_oCmd.Execute
                    m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
                Catch ex As Exception
                    m_oRs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                If m_oRs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_GROUPE_DE_BE", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    ' The beneficiary is added to the group list by IDGRP, entity and PAYE name.
                    m_SbSqlCmd.Append("insert into GRP_BENEF_LIST (IDGRP,VPNAME,BENEF_NAME) values (")
                    m_SbSqlCmd.Append(m_oRs.Fields("IDGRP").Value.ToString)
                    m_SbSqlCmd.Append(", '")
                    m_SbSqlCmd.Append(Entity_Name)
                    m_SbSqlCmd.Append("',N'")
                    m_SbSqlCmd.Append(p_hashVal.Item("PAYE").ToString.Replace("'", "''"))
                    m_SbSqlCmd.Append("' )")
                    Try
                        p_oCmd.CommandText = m_SbSqlCmd.ToString
                        ' Any error from this insert is caught and only clears the builder, so a
                        ' failed group insert, whatever its cause, does not reject the record.
                        p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                        m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
                    Catch ex As Exception
                        m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
                    End Try
                End If
                m_oRs.Close()
                m_oRs = Nothing
            End If
            'CR 1118 gestion du type de creation selon le payeur 
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdonbehalfof", "NO"), "YES") = 0 Then
                ' With Vdonbehalfof YES a payer distinct from DONORDRE must exist in SIGN_ENT, and
                ' its NONRESIDENT flag replaces the ordering party's. An empty PAYEUR, or the
                ' setting off, makes PAYEUR equal to DONORDRE; a PAYEUR equal to DONORDRE after
                ' trimming is kept as imported without a lookup.
                m_strVippn = p_hashVal.Item("PAYEUR").ToString()
                If Not String.IsNullOrEmpty(m_strVippn) Then
                    If String.Compare(m_strVippn.Trim, p_hashVal.Item("DONORDRE").ToString.Trim()) <> 0 Then
                        m_SbSqlCmd.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                        m_SbSqlCmd.Append(m_strVippn.Trim.Replace("'", "''"))
                        m_SbSqlCmd.Append("'")
                        Try
                            p_oCmd.CommandText = m_SbSqlCmd.ToString
                            m_oRs = p_oCmd.Execute
                            m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
                        Catch ex As Exception
                            m_oRs = Nothing
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End Try
                        If m_oRs.EOF Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYEUR_INEX", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            m_intRet = CInt(m_oRs.Fields("NONRESIDENT").Value)
                            m_strOrgNFsCountry = m_intRet.ToString
                            If String.IsNullOrEmpty(m_strOrgNFsCountry) Then
                                m_strOrgNFsCountry = "0"
                            End If
                            m_oRs.Close()
                            m_oRs = Nothing
                        End If
                    End If
                Else
                    p_hashVal.Item("PAYEUR") = p_hashVal.Item("DONORDRE").ToString
                End If
            Else
                p_hashVal.Item("PAYEUR") = p_hashVal.Item("DONORDRE").ToString
            End If
            'verif compte emetteur 
            m_SbSqlCmd.Append("Select AGENCE.IDBIC,")
            ' The debit account must belong to PAYEUR and match ACCT_FROM either as COMPTE
            ' (untrimmed text) or as CRITERE_ECLATEMENT (trimmed text). The joins bring its agency
            ' BIC, country code, currency type, bank name, transaction type and account format.
            m_SbSqlCmd.Append("CODEPAYS,")
            m_SbSqlCmd.Append("TYPE_DEVISE,")
            m_SbSqlCmd.Append("LIBBANK,")
            m_SbSqlCmd.Append("TYPE_CPTE.TYPE_TRANSACTION,")
            m_SbSqlCmd.Append("CPTE.FORMAT_COMPTE,")
            m_SbSqlCmd.Append("CPTE.COMPTE from CPTE,TYPE_CPTE,AGENCE,DEVISE where ")
            m_SbSqlCmd.Append("TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE ")
            m_SbSqlCmd.Append("and CPTE.DEVISE=DEVISE.DEVISE and ")
            m_SbSqlCmd.Append("CPTE.CODEAGENCE=AGENCE.CODEAGENCE and ")
            m_SbSqlCmd.Append("VPNAME = '")
            m_SbSqlCmd.Append(p_hashVal.Item("PAYEUR").ToString.Replace("'", "''"))
            m_SbSqlCmd.Append("' and (COMPTE=N'")
            m_SbSqlCmd.Append(p_hashVal.Item("ACCT_FROM").ToString.Replace("'", "''"))
            m_SbSqlCmd.Append("' OR CRITERE_ECLATEMENT=N'")
            m_SbSqlCmd.Append(p_hashVal.Item("ACCT_FROM").ToString.Trim.Replace("'", "''"))
            m_SbSqlCmd.Append("')")
            Try
                p_oCmd.CommandText = m_SbSqlCmd.ToString
                m_oRs = p_oCmd.Execute
                m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
            Catch ex As Exception
                m_oRs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End Try
            If m_oRs.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_A_DEBIT", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            Else
                ' ACCT_FROM is replaced by the account's trimmed COMPTE, so a record that named
                ' the account through CRITERE_ECLATEMENT is stored with the real account number;
                ' the fee-account checks later compare against this value.
                p_hashVal.Item("ACCT_FROM") = m_oRs.Fields("COMPTE").Value.ToString.Trim
                ' The account type must allow transaction type 2 or 3; any other value rejects the
                ' record.
                If Not CInt(m_oRs.Fields("TYPE_TRANSACTION").Value) = 2 And Not CInt(m_oRs.Fields("TYPE_TRANSACTION").Value) = 3 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                m_strHostCurrCode = m_oRs.Fields("CODEPAYS").Value.ToString.Trim
                ' The mapped value kept in m_strHostCountry is what the bonification currency
                ' check later compares with CHF.
                m_strHostCountry = GetDeviseCodeFromCountryCode(m_oRs.Fields("CODEPAYS").Value.ToString.Trim)
                m_strHostTypeDev = m_oRs.Fields("TYPE_DEVISE").Value.ToString.Trim
                m_strAcctBank = m_oRs.Fields("LIBBANK").Value.ToString.Trim
                'verifications specifiques aux paiements SEPA avant écrasement du histo  
                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "SEPA") = 0 Then
                    'verif du pays du compte emetteur qui doit appartenir à la zone sepa
                    If Not IsCountryInSEPAZone(m_strHostCurrCode) Then
                        ' In SEPA mode the debit account's country code must pass
                        ' IsCountryInSEPAZone, its FORMAT_COMPTE must be 2, and its trimmed agency
                        ' BIC, when present, must have 8 or 11 characters; a missing BIC is only
                        ' rejected when IsBicMandatory requires one for the ENTITY role. These run
                        ' before the later steps overwrite the record.
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_ZONE_SEPA", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        'verif type de l'RIB
                        If CInt(m_oRs.Fields("FORMAT_COMPTE").Value) <> 2 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE_IBAN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            'controle du BIC
                            If m_oRs.Fields("IDBIC").Value Is System.DBNull.Value OrElse String.IsNullOrEmpty(m_oRs.Fields("IDBIC").Value.ToString) Then
                                If IsBicMandatory(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdbiccontrol", 0), "ENTITY") Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_AG_CPTE_DEB", "", p_hwdRjFile, "vdom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            ElseIf m_oRs.Fields("IDBIC").Value.ToString.Trim.Length <> 8 AndAlso m_oRs.Fields("IDBIC").Value.ToString.Trim.Length <> 11 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_AG_CPTE_DEB", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            m_oRs.Close()
            m_oRs = Nothing

            'verif du compte a debiter (si deux agences ont le mm nom)
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdalldebitaccount", "NO"), "NO") = 0 Then
                ' With Vdalldebitaccount at its NO fallback, the account's LIBBANK must equal the
                ' trimmed BANKEMET, so the debited account has to be held at the issuing bank
                ' named in the record; any other setting skips this test.
                If String.Compare(m_strAcctBank, p_hashVal.Item("BANKEMET").ToString.Trim) <> 0 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DEBITER_NOT_IN_THE_BANK", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If

            'verif du caractère domestique
            If String.Compare(m_strHostCurrCode, m_strBenefNFsCountry) <> 0 AndAlso Not IsDomesticPayment(m_strHostCurrCode, m_strBenefNFsCountry, GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdDebitedCreditedAccountCountryRules", "")) Then
                ' Equal country codes pass without calling IsDomesticPayment; otherwise the two
                ' codes and the VdDebitedCreditedAccountCountryRules setting must be accepted by
                ' it. Example: FR against FR passes at once, FR against another code depends on
                ' those rules.
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_CARACTERE_DOMESTIQUE_NON_RESPECTE", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End If
            'verif payee --ne peut pas etre vide  
            'verif que l'identifiant n'est pas déjà tarité
            '------mantis 0010808-------------------------------------------------
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdbeneficiary", "NO"), "YES") = 0 Then
                'Donnera le Num id benef, correspond uniquement au alpha ID Beneficiary (75) et pas forcément à l’expéditeur alphanumeric name (50) et ou destinataire alphanumeric name (70)
                If String.IsNullOrEmpty(p_hashVal.Item("BENEF_NAME").ToString) Then
                    ' Under Vdbeneficiary YES an empty BENEF_NAME is filled from BENEF_LABEL cut
                    ' to 35 characters; example: a 50-character label keeps its first 35. If the
                    ' result is still empty, PAYE is used.
                    If p_hashVal.Item("BENEF_LABEL").ToString.Length <= 35 Then
                        p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("BENEF_LABEL").ToString
                    Else
                        p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("BENEF_LABEL").ToString.Substring(0, 35)
                    End If
                End If
                m_strVippn = p_hashVal.Item("BENEF_NAME").ToString

                If String.IsNullOrEmpty(m_strVippn) Then
                    p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("PAYE").ToString
                Else
                    ' A BENEF_NAME different from PAYE (trimmed name against untrimmed PAYE)
                    ' points to another beneficiary, which must exist in BENEF for the entity and
                    ' whose label must fit m_intMaxLength; here a NULL label reads as empty and
                    ' passes.
                    If String.Compare(m_strVippn.Trim, p_hashVal.Item("PAYE").ToString) <> 0 Then
                        m_SbSqlCmd.Append("Select BENEF_NON_RESIDENT,BENEF_LABEL from BENEF where BENEF_NAME = N'")
                        m_SbSqlCmd.Append(m_strVippn.Replace("'", "''").Trim)
                        m_SbSqlCmd.Append("' and VPNAME = '")
                        m_SbSqlCmd.Append(Entity_Name)
                        m_SbSqlCmd.Append("'")
                        Try
                            p_oCmd.CommandText = m_SbSqlCmd.ToString
                            m_oRs = p_oCmd.Execute
                            m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
                        Catch ex As Exception
                            m_oRs = Nothing
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End Try
                        If m_oRs.EOF Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_TIERS_INEXISTANT", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            If Not m_oRs.Fields("BENEF_LABEL").Value.ToString.Length <= m_intMaxLength Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", m_intMaxLength.ToString, p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            m_oRs.Close()
                            m_oRs = Nothing
                        End If

                    End If

                End If
            Else
                ' Without Vdbeneficiary, BENEF_NAME always becomes PAYE, whatever the import held.
                p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("PAYE").ToString
            End If
            'verif nonresident du payee 
            '**se deplace ds le CtrlII_invoices**********
            ''verif reference -- ne peut pas etre vide  
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdreference", 16)
            ' Vdreference falls back to 16. A positive limit makes REFERENCE mandatory; a limit of
            ' 0 lets an empty reference through but rejects any non-empty one. Example: limit 16
            ' and a 17-character reference give IDS_LONGUEUR_RE with "16" as argument.
            m_strVippn = p_hashVal.Item("REFERENCE").ToString
            If m_intRet > 0 And String.IsNullOrEmpty(m_strVippn) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_N", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            ElseIf m_strVippn.Length > m_intRet Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_RE", m_intRet.ToString, p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End If

            ' verif de la longueur de VimoPspd (Vdbeneficiaryreference)  si pas de benefinary reference ds la createproperty
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdbeneficiaryreference", 0)
            ' Vdbeneficiaryreference falls back to 0, so unless the profile sets a length any
            ' non-empty REFERENCE_BENEF is rejected while an empty one always passes;
            ' PAYMENTNUMBER follows the same rule with vdpaymentnumber.
            m_strVippn = p_hashVal.Item("REFERENCE_BENEF").ToString

            If m_strVippn.Length > m_intRet Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_BENEF_CTRLERR", m_intRet.ToString(), p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End If

            'verif paymentnumber longueur vimoidve
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "vdpaymentnumber", 0)
            m_strVippn = p_hashVal.Item("PAYMENTNUMBER").ToString
            If m_strVippn.Length > m_intRet Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYMENT_NUMBER_CTRLERR", m_intRet.ToString, p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End If
            'verif montant
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdamount", 0)
            ' AMOUNT is mandatory. The limit from Vdamount applies to the amount as printed back
            ' from its Double value, and with the fallback 0 any amount fails that length test.
            m_strVippn = p_hashVal.Item("AMOUNT").ToString
            If String.IsNullOrEmpty(m_strVippn) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            Else
                ' CDbl parses with the current culture; text it cannot read is rejected as an
                ' incorrect amount.
                If Not IsNumeric(m_strVippn) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                ' Example: "0150" parses to 150 and prints as "150", length 3, so leading zeros
                ' don't count toward the limit. IsValidAmount then judges the reprinted text.
                m_lngAmount = CDbl(m_strVippn)
                m_strVippn = m_lngAmount.ToString
                If m_strVippn.Length > m_intRet Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MO", m_intRet.ToString, p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    If Not IsValidAmount(m_strVippn) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        ' m_CtrlMaxAmount gets the Vddefaultmaxamount setting, the issuing bank
                        ' and the original AMOUNT text rather than the reprinted one; it returns 1
                        ' or 2 for the two over-limit rejections, and any other value lets the
                        ' record go on.
                        m_intMaxAmount = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vddefaultmaxamount", 0)
                        m_intRetMaxAmount = m_CtrlMaxAmount(m_intMaxAmount, p_hashVal.Item("BANKEMET").ToString(), p_oCmd, p_hashVal.Item("AMOUNT").ToString())
                        If m_intRetMaxAmount = 1 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_MONT_SUP_PAYS", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        ElseIf m_intRetMaxAmount = 2 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_MONT_SUP", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                End If
            End If
            'verif currency_amount non vide 

            'Authorised values are alphabetical codes (from the 'currency code' list of values provided by the ISO4217 for currency description). (3 char)
            m_strVippn = p_hashVal.Item("CURRENCY_AMOUNT").ToString
            ' CURRENCY_AMOUNT is mandatory and must pass IsCurrencyCode; in SEPA mode only the
            ' exact text EUR is accepted.
            If String.IsNullOrEmpty(m_strVippn) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEVISE_NON_", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            Else
                If Not IsCurrencyCode(m_strVippn) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DEVISE_", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "SEPA") = 0 Then
                    If String.Compare(m_strVippn, "EUR") <> 0 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CURRENCY_AMOUNT_SEPA", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            End If
            'verif execution date
            m_strVippn = p_hashVal.Item("OP_DATE").ToString
            ' OP_DATE is mandatory and must pass IsValidDate. m_CtrlOpDate then applies its own
            ' rules; a True result ends the record as failed with no rejection written here.
            If String.IsNullOrEmpty(m_strVippn) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_DEXECUTION", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            Else
                If Not IsValidDate(m_strVippn) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                ElseIf m_CtrlOpDate(m_strVippn, p_oCmd, p_hashVal, p_i, p_hwdRjFile, "vdom") Then
                    p_blnSuccess = False
                    Exit Sub

                End If
            End If
            'valdate => validation date ds vimoutil
            m_strVippn = p_hashVal.Item("VAL_DATE").ToString
            ' VAL_DATE has no separate empty test, so whether an empty value passes is left to
            ' IsValidDate.
            If Not IsValidDate(m_strVippn) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_VALDATE", "", p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End If

            'finality
            '' verif si Finality non vide  
            '' Mantis 0012575 / Virements Domestiques : finalite virement 
            '' CR MO-CO S4 976 : 
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinality", "NO"), "YES") = 0 Then
                ' Under Vdfinality YES each accepted FINALITY code, 0 to 24 and 30 to 42, has its
                ' own profile switch, and a switch left at its NO fallback rejects the code; any
                ' other code, including an empty one, falls to Case Else. With Vdfinality off,
                ' FINALITY is forced to "0".
                Select Case p_hashVal.Item("FINALITY").ToString

                    Case "0"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitystandard", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "1"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitysalary", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "2"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitysupplier", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    ' Code 3 reads Vdfinalitydepension only in DB mode with debit-account country
                    ' DE; every other case reads Vdfinalitypension. Example: DB mode with country
                    ' BE uses Vdfinalitypension.
                    Case "3"
                        ' prevu "etude" pour PAYMUL DB
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "DB") = 0 And String.Compare(m_strHostCurrCode, "DE") = 0 Then
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitydepension", "NO"), "NO") = 0 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Else
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitypension", "NO"), "NO") = 0 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    Case "4"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitywater", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "5"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitygas", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "6"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityelectricity", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "7"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitygasandelectricity", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "8"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityphone", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "9"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitytelex", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "10"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityrent", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "11"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityothers", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    ' Codes 12, 13 and 14 use the BE-specific switches in DB mode when the debit
                    ' account's country is BE, and the general switches otherwise.
                    Case "12"
                        'prevue "non" pour PAYMUL DB, AT
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "DB") = 0 And String.Compare(m_strHostCurrCode, "BE") = 0 Then
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitybefamilyallowance", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Else
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityfamilyallowance", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If

                    Case "13"
                        ' prevu "non" pour PAYMUL DB, BE
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "DB") = 0 And String.Compare(m_strHostCurrCode, "BE") = 0 Then
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitybesubstituteincome", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Else
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitysubstituteincome", "NO"), "NO") = 0 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If

                    Case "14"
                        ' prevu "non" pour PAYMUL DB, BE
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "DB") = 0 And String.Compare(m_strHostCurrCode, "BE") = 0 Then
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitybeauthoritiespayment", "NO"), "NO") = 0 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Else
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityauthoritiespayment", "NO"), "NO") = 0 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    Case "15"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitysocialministry", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "16"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitysocialministry2", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "17"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityexpenseaccount", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "18"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityelectricityrefund", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "19"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityvtarefund", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "20"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityhouseincome", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "21"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityexchangetransaction", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "22"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitybegoodspurchase", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "23"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitybecapitalretirement", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "24"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitybeservicespurchase", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "30"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitycash", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "31"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitycort", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "32"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitydivi", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "33"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityhedg", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "34"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityintc", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "35"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityinte", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "36"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityloan", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "37"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitysecu", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "38"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityssbe", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "39"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitytaxs", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "40"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitytrad", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "41"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalityvatx", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "42"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfinalitywhld", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case Else
                        ' "invalid finality"
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                End Select
            Else
                p_hashVal.Item("FINALITY") = "0"
            End If

            'execprior
            'Priority instruction
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdexecutionprioritary", "NO")
                ' With Vdexecutionprioritary YES, EXECPRIORIT may be "0" or "1" and becomes "0"
                ' when empty. Otherwise, under strict control only the exact text "0" passes, so
                ' an empty value is rejected too; without strict control the field is forced to
                ' "0".
                Case "YES"
                    If Not String.IsNullOrEmpty(p_hashVal.Item("EXECPRIORIT").ToString) Then
                        Select Case p_hashVal.Item("EXECPRIORIT").ToString
                            Case "0", "1"
                            Case Else
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_E", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                        End Select
                    Else
                        p_hashVal("EXECPRIORIT") = "0"
                    End If
                Case Else
                    If m_blnStrictCtrl AndAlso String.Compare(p_hashVal.Item("EXECPRIORIT").ToString, "0") <> 0 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EX", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        p_hashVal("EXECPRIORIT") = "0"
                    End If
            End Select

            'mode de regle
            m_strVippn = p_hashVal.Item("MOTIF").ToString

            ' Country-specific motive limits apply only in DB mode with priority enabled;
            ' countries outside the list use Vdreason for both limits. Example: country FR uses
            ' VduFRreason for EXECPRIORIT "1" and VdnuFRreason otherwise.
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "DB") = 0 And String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdexecutionprioritary", "NO"), "YES") = 0 Then

                Select Case m_strHostCurrCode
                    Case "AU"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduAUreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuAUreason", 0)
                    Case "BE"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduBEreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuBEreason", 0)
                    Case "CZ"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduCZreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuCZreason", 0)
                    Case "DK"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduDKreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuDKreason", 0)
                    Case "FI"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduFIreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuFIreason", 0)
                    Case "FR"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduFRreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuFRreason", 0)
                    Case "DE"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduDEreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuDEreason", 0)
                    Case "GB"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduGBreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuGBreason", 0)
                    Case "HU"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduHUreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuHUreason", 0)
                    Case "IE"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduIEreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuIEreason", 0)
                    Case "IT"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduITreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuITreason", 0)
                    Case "LU"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduLUreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuLUreason", 0)
                    Case "NL"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduNLreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuNLreason", 0)
                    Case "NO"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduNOreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuNOreason", 0)
                    Case "PL"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduPLreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuPLreason", 0)
                    Case "PT"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduPTreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuPTreason", 0)
                    Case "ES"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduESreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuESreason", 0)
                    Case "SE"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduSEreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuSEreason", 0)
                    Case "CH"
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VduCHreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdnuCHreason", 0)
                    Case Else
                        m_intVduAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdreason", 0)
                        m_intVdnuAUreason = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdreason", 0)
                End Select

                ' EXECPRIORIT is already normalised, so "1" takes the urgent limit and anything
                ' else the non-urgent one, passed as the message argument. Example: limit 35 and a
                ' 40-character MOTIF are rejected.
                If String.Compare(p_hashVal.Item("EXECPRIORIT").ToString, "1") = 0 Then
                    If m_strVippn.Length > m_intVduAUreason Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MOT", m_intVduAUreason.ToString, p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                Else
                    If m_strVippn.Length > m_intVdnuAUreason Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MOT", m_intVdnuAUreason.ToString, p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            Else
                ' Outside that mode Vdreason alone applies; its fallback 0 rejects any non-empty
                ' MOTIF while an empty one always passes.
                m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdreason", 0)
                If m_strVippn.Length > m_intRet Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MOT", m_intRet.ToString, p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If
            ' * détail facture*'taille du champ no sens
            m_strVippn = p_hashVal.Item("INVOICEDETAIL").ToString
            ' INVOICEDETAIL is optional; only a non-empty value longer than Vdinvoicesdetail is
            ' rejected, so with the fallback 0 any non-empty value is.
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdinvoicesdetail", 0)
            If (Not String.IsNullOrEmpty(m_strVippn)) AndAlso (m_strVippn.Length > m_intRet) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_DETAIL_FACTURE", m_intRet.ToString, p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End If

            ''verif bonificationcurrency vide ou devise valide
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdbonificationcurrency", "NO"), "YES") = 0 Then
                ' Under Vdbonificationcurrency YES, BONIF_CURRENCY must pass IsCurrencyCode. When
                ' m_strHostCountry is CHF and TYPE_DEVISE is not CHF, it must itself be CHF.
                ' Example: CHF, EUR and EUR is rejected; CHF, EUR and CHF passes. Without the
                ' setting the field is left unchecked.
                m_strVippn = p_hashVal.Item("BONIF_CURRENCY").ToString
                If Not IsCurrencyCode(m_strVippn) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DEVISE_DE_BONIFICATION", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    If String.Compare(m_strHostCountry, "CHF") = 0 And String.Compare(m_strHostTypeDev, "CHF") <> 0 And String.Compare(m_strVippn, m_strHostCountry) <> 0 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEVISE_DE_BONIFICATION_INCORRECTE", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If

            End If
            'commande free of charge
            m_strVippn = p_hashVal.Item("IMP_FRAIS").ToString
            'param imputation des frais
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfees", "NO")
                ' Under Vdfees YES, IMP_FRAIS is mandatory and must be 1, 2, 3 or 5, each allowed
                ' only when its own switch is not NO. Otherwise strict control rejects any value,
                ' and IMP_FRAIS is then forced to "0".
                Case "YES"
                    If String.IsNullOrEmpty(m_strVippn) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DE", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        Select Case m_strVippn
                            Case "1"
                                'cas de Our
                                If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfeespayor", "NO") = "NO" Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vdom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case "2"
                                'cas de Ben
                                If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfeespayee", "NO") = "NO" Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vdom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case "3"
                                'cas de Share
                                If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfeesshare", "NO") = "NO" Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vdom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case "5"
                                'cas Separate agreement
                                If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfeesagreement", "NO") = "NO" Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vdom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case Else
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                        End Select
                    End If
                Case Else
                    If m_blnStrictCtrl Then
                        If Not String.IsNullOrEmpty(m_strVippn) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES_", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    p_hashVal("IMP_FRAIS") = "0"
            End Select

            ''frais account -- pas verifié en PROD
            m_strVippn = p_hashVal.Item("FRAIS_ACCOUNT").ToString
            ' With Vdfeesaccount at NO, FRAIS_ACCOUNT is refused only under strict control and
            ' otherwise kept as imported. With it enabled, the normalised IMP_FRAIS decides: codes
            ' 1 and 3 take a fee account, 2 and 5 forbid one, and "0" forbids one.
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfeesaccount", "NO"), "NO") = 0 Then
                If m_blnStrictCtrl Then
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DE_FRAIS_", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If

            Else
                If String.Compare(p_hashVal.Item("IMP_FRAIS").ToString, "0") <> 0 Then
                    Select Case p_hashVal.Item("IMP_FRAIS").ToString
                        Case "1", "3"
                            'cas de Our ou share 
                            If String.IsNullOrEmpty(m_strVippn) Then
                                ' An empty fee account defaults to the debit account, already
                                ' replaced by its real COMPTE, and one equal to it needs no
                                ' lookup; any other account must exist in CPTE under PAYEUR.
                                p_hashVal.Item("FRAIS_ACCOUNT") = p_hashVal.Item("ACCT_FROM").ToString
                                Exit Select
                            ElseIf String.Compare(p_hashVal.Item("ACCT_FROM").ToString, m_strVippn) = 0 Then
                                Exit Select
                            End If
                            m_SbSqlCmd.Append("Select COMPTE from CPTE where VPNAME = '")
                            m_SbSqlCmd.Append(p_hashVal.Item("PAYEUR").ToString.Replace("'", "''"))
                            m_SbSqlCmd.Append("' and COMPTE=N'")
                            m_SbSqlCmd.Append(m_strVippn.Replace("'", "''"))
                            m_SbSqlCmd.Append("'")
                            Try
                                p_oCmd.CommandText = m_SbSqlCmd.ToString
                                m_oRs = p_oCmd.Execute
                                m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
                            Catch ex As Exception
                                m_oRs = Nothing
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End Try
                            If m_oRs.EOF Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DE_FRAIS_A", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                m_oRs.Close()
                                m_oRs = Nothing
                            End If
                        Case "2", "5"
                            'cas de Ben ou separate agreement
                            If Not String.IsNullOrEmpty(m_strVippn) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DE_FRAIS", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                Exit Select
                            End If
                        Case Else
                            'banque
                            If String.IsNullOrEmpty(m_strVippn) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DE_FRAIS", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                    End Select
                Else
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DE_FRAIS_M", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            End If

            'payment mode vide 
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmode", "NO")
                ' Under Vdpaymentmode YES, REG_MODE is mandatory and must be 1 or 4 to 13, each
                ' behind its own switch; other values are rejected. Without the setting REG_MODE
                ' is forced to "0".
                Case "YES"
                    m_strVippn = p_hashVal.Item("REG_MODE").ToString
                    If String.IsNullOrEmpty(m_strVippn) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEM", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    Select Case m_strVippn
                        Case "1"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodestd", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "4"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodechq", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "5"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodechqbe1", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "6"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodechqbe2", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "7"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodechqbe3", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "8"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodechqbe4", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "9"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodepostassigbe1", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "10"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodepostassigbe2", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "11"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodepostassigbe3", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "12"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodepostassigbe4", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "13"
                            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpaymentmodemisd", "NO") = "NO" Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case Else
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLEME", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                    End Select
                Case Else
                    p_hashVal("REG_MODE") = "0"
            End Select

            'invoice ref >32 => simulation de Vimoinvref =type alphanumeric15=> 
            'integer 32 => alphanumeric 140
            m_strVippn = p_hashVal.Item("INVOICEREF").ToString
            ' INVOICEREF is optional and only length-checked against Vdinvoiceref; with the
            ' fallback 0 any non-empty reference is rejected.
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdinvoiceref", 0)
            If (Not String.IsNullOrEmpty(m_strVippn)) AndAlso (m_strVippn.Length > m_intRet) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_REFERENCE_FACTURE", m_intRet.ToString(), p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End If
            'invoice date vide
            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdinvoicedate", "NO") = "YES" Then
                ' Under Vdinvoicedate YES the invoice date is mandatory and must pass IsValidDate;
                ' otherwise it is cleared so no imported date is stored.
                m_strVippn = p_hashVal.Item("INVOICEDATE").ToString
                If String.IsNullOrEmpty(m_strVippn) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_FACTURE_NON_SAISIE", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                ElseIf Not IsValidDate(m_strVippn) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE_FACTURE_INCORRECT", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            Else
                p_hashVal("INVOICEDATE") = ""
            End If

            'montant paye
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdamountpaid", 0)
            ' AMOUNTPAID, ORIGINAMOUNT and DISCOUNTAMOUNT share one rule: a positive limit keeps
            ' the optional field and checks its raw text for length, then IsValidAmount; a limit
            ' of 0 clears it. Unlike AMOUNT the text is not reprinted first.
            If m_intRet > 0 Then
                m_strVippn = p_hashVal.Item("AMOUNTPAID").ToString
                If Not String.IsNullOrEmpty(m_strVippn) Then
                    If m_strVippn.Length > m_intRet Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MONTANT_PAYE_SUPERIEUR_A", m_intRet.ToString(), p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    If Not IsValidAmount(m_strVippn) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_MONTANT_PAYE_INCORRECT", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            Else
                p_hashVal("AMOUNTPAID") = ""
            End If
            'montant origin
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdoriginamount", 0)
            If m_intRet > 0 Then
                m_strVippn = p_hashVal.Item("ORIGINAMOUNT").ToString
                If Not String.IsNullOrEmpty(m_strVippn) Then
                    If m_strVippn.Length > m_intRet Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MONTANT_ORIGINE_SUPERIEUR_A", m_intRet.ToString(), p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    If Not IsValidAmount(m_strVippn) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_MONTANT_ORIGINE_INCORRECT", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            Else
                p_hashVal("ORIGINAMOUNT") = ""
            End If
            'montant de la remise
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vddiscountamount", 0)
            If m_intRet > 0 Then
                m_strVippn = p_hashVal.Item("DISCOUNTAMOUNT").ToString
                If Not String.IsNullOrEmpty(m_strVippn) Then
                    If m_strVippn.Length > m_intRet Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MONTANT_REMISE_SUPERIEUR_A", m_intRet.ToString(), p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    If Not IsValidAmount(m_strVippn) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_MONTANT_REMISE_INCORRECT", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            Else
                p_hashVal("DISCOUNTAMOUNT") = ""
            End If
            'beneficiaire avertissemt=>payeenotice
            m_strVippn = p_hashVal.Item("ALERTBENEF").ToString
            ' Under Vdpayeenotice YES, ALERTBENEF may be "0" or "1" and defaults to "0"; otherwise
            ' strict control rejects any value and the field is forced to "0". The mode and number
            ' checks that follow rely on the value settled here.
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpayeenotice", "NO")
                Case "YES"
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        If m_strVippn <> "0" AndAlso m_strVippn <> "1" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AVERTISSEME", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal("ALERTBENEF") = "0"
                    End If
                Case Else
                    If m_blnStrictCtrl Then
                        If Not String.IsNullOrEmpty(m_strVippn) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AVERTISSEMEN", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    p_hashVal("ALERTBENEF") = "0"
            End Select
            'mode de lalerte=>payeenoticemode
            If String.Compare(p_hashVal("ALERTBENEF").ToString, "1") = 0 Then
                ' ALERTBENEF "1" requires a mode from 1 to 5; ALERTBENEF "0" requires an empty
                ' mode, which is then set to "0". Example: "0" with mode "2" is rejected, and "1"
                ' with mode "6" is rejected.
                Select Case p_hashVal.Item("ALERTBENEFMODE").ToString
                    Case "1", "2", "3", "4", "5"
                    Case Else
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_AVERTI", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub

                End Select
            Else
                If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFMODE").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DAVERT", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    p_hashVal("ALERTBENEFMODE") = "0"
                End If
            End If
            'Numero d'avertissement=> ALERTBENEFWITH 
            If String.Compare(p_hashVal.Item("ALERTBENEFMODE").ToString, "0") <> 0 Then
                ' A mode other than "0" needs a notice number in ALERTBENEFWITH and mode "0"
                ' forbids one, so with ALERTBENEF "1" a number is always required.
                If String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFWITH").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NUMERO_DAVE", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            Else
                If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFWITH").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NUMERO_DAVER", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If
            ' The bank-notice fields ALERTBENEFBQ, ALERTBENEFBQMODE and ALERTBENEFBQWITH follow
            ' the same three rules as the payee notice, driven by Vdbqpayeenotice.
            m_strVippn = p_hashVal.Item("ALERTBENEFBQ").ToString
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdbqpayeenotice", "NO")
                Case "YES"
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        If m_strVippn <> "0" AndAlso m_strVippn <> "1" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AVERTISSEMENT", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal("ALERTBENEFBQ") = "0"
                    End If
                Case Else
                    If m_blnStrictCtrl Then
                        If Not String.IsNullOrEmpty(m_strVippn) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AVERTISSEMENT_", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    p_hashVal("ALERTBENEFBQ") = "0"
            End Select
            'mode de lalerte bq =>bqpayeenoticemode
            If String.Compare(p_hashVal("ALERTBENEFBQ").ToString, "1") = 0 Then
                Select Case p_hashVal.Item("ALERTBENEFBQMODE").ToString
                    Case "1", "2", "3", "4", "5"
                    Case Else
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_AVERTIS", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                End Select
            Else
                If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFBQMODE").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DAVERTI", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    p_hashVal("ALERTBENEFBQMODE") = "0"
                End If
            End If
            'Numero d'avertissement=>BQALERTBENEFWITH
            If String.Compare(p_hashVal.Item("ALERTBENEFBQMODE").ToString, "0") <> 0 Then
                If String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFBQWITH").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NUMERO_DAVERT", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            Else
                If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFBQWITH").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NUMERO_DAVERTI", "", p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If

            'regDContract
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdcorptrade", "NO")
                ' REGCONTRAT, REGEXCLUSIF and IDNECBENEF share one shape: with their switch YES
                ' the value must be "0" or "1" and defaults to "0"; otherwise strict control
                ' rejects a non-empty value and the field is forced to "0".
                Case "YES"
                    m_strVippn = p_hashVal.Item("REGCONTRAT").ToString
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        If m_strVippn <> "0" AndAlso m_strVippn <> "1" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_D", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal("REGCONTRAT") = "0"
                    End If

                Case Else
                    If m_blnStrictCtrl Then
                        If Not String.IsNullOrEmpty(p_hashVal.Item("REGCONTRAT").ToString) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_DE", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    p_hashVal("REGCONTRAT") = "0"
            End Select

            'regEx
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdbenonly", "NO")
                Case "YES"
                    m_strVippn = p_hashVal.Item("REGEXCLUSIF").ToString
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        If m_strVippn <> "0" AndAlso m_strVippn <> "1" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_R", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal("REGEXCLUSIF") = "0"
                    End If

                Case Else
                    If m_blnStrictCtrl Then
                        If Not String.IsNullOrEmpty(p_hashVal.Item("REGEXCLUSIF").ToString) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_RE", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    p_hashVal("REGEXCLUSIF") = "0"
            End Select

            'identificationbeneficiary
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdbenhold", "NO")
                Case "YES"
                    m_strVippn = p_hashVal.Item("IDNECBENEF").ToString
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        If m_strVippn <> "0" AndAlso m_strVippn <> "1" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_I", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal("IDNECBENEF") = "0"
                    End If

                Case Else
                    If m_blnStrictCtrl Then
                        If Not String.IsNullOrEmpty(p_hashVal.Item("IDNECBENEF").ToString) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_ID", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    p_hashVal("IDNECBENEF") = "0"
            End Select

            'execrtgs 
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdexecutionRTGS", "NO")
                ' EXECRTGS follows the same shape when VdexecutionRTGS is YES.
                Case "YES"
                    m_strVippn = p_hashVal.Item("EXECRTGS").ToString
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        If m_strVippn <> "0" AndAlso m_strVippn <> "1" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EXE", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal("EXECRTGS") = "0"
                    End If

                Case Else
                    ' Unlike the three flags before it, EXECRTGS under strict control is compared
                    ' with "0", so an explicit "0" passes while an empty value is rejected.
                    If m_blnStrictCtrl Then
                        If String.Compare(p_hashVal.Item("EXECRTGS").ToString, "0") <> 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EXEC", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    p_hashVal("EXECRTGS") = "0"
            End Select

            'directpay avec commande 56486 / 0005902
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VddirectpaymentCCC", "NO")
                ' PAYMENT_CCC and SUBMISSIONCODE accept "0" or "1" when enabled and default to
                ' "0"; when disabled they are forced to "0" with no strict-control rejection.
                Case "YES"
                    m_strVippn = p_hashVal.Item("PAYMENT_CCC").ToString
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        If m_strVippn <> "0" AndAlso m_strVippn <> "1" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYMENT_CCC_CTRLERR", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal("PAYMENT_CCC") = "0"
                    End If
                Case Else
                    'PAYMENT_CCC n'est pas exporté dans les paiements RU
                    p_hashVal("PAYMENT_CCC") = "0"
            End Select
            'submission code #70705 
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "vdsubmissioncode", "NO")
                Case "YES"
                    m_strVippn = p_hashVal.Item("SUBMISSIONCODE").ToString
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        If m_strVippn <> "0" AndAlso m_strVippn <> "1" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_SUBMISSION_CODE_CTRLERR", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal("SUBMISSIONCODE") = "0"
                    End If
                Case Else
                    'SUBMISSION_CODE n'est pas exporté dans les paiements RU
                    p_hashVal("SUBMISSIONCODE") = "0"
            End Select
            'AVP_REF 
            'Advicereference
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpmtadviceref", 0)
            ' AVP_REF is kept only when Vdpmtadviceref gives a positive limit, and a non-empty
            ' value longer than that limit is rejected; otherwise it is cleared.
            If m_intRet > 0 Then
                m_strVippn = p_hashVal.Item("AVP_REF").ToString
                If (Not String.IsNullOrEmpty(m_strVippn)) AndAlso (m_strVippn.Length > m_intRet) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AVP_REF_SUPERIEUR_A", m_intRet.ToString(), p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            Else
                p_hashVal("AVP_REF") = ""
            End If

            'payment avice
            Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdpmtadvicemode", "NO")
                ' Under Vdpmtadvicemode YES the advice type decides which fields survive: types 0,
                ' 1, 2, 3 and 5 drop the name, address and country, type 4 drops the text, and
                ' other values are rejected. An empty type becomes "0" without clearing anything;
                ' with the setting off every advice field is cleared.
                Case "YES"
                    m_strVippn = p_hashVal.Item("AVP_MISD_TYPE").ToString
                    If Not String.IsNullOrEmpty(m_strVippn) Then
                        Select Case m_strVippn
                            Case "0", "1", "2", "3", "5"
                                p_hashVal.Item("AVP_MISD_NAME") = ""
                                p_hashVal.Item("AVP_MISD_ADDR1") = ""
                                p_hashVal.Item("AVP_MISD_ISOPAYS") = ""
                            Case "4"
                                p_hashVal.Item("AVP_MISD_TEXT") = ""
                            Case Else
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MISDTYPE_CODE_CTRLERR", "", p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                        End Select
                    Else
                        p_hashVal("AVP_MISD_TYPE") = "0"
                    End If
                Case Else
                    p_hashVal("AVP_MISD_TYPE") = "0"
                    p_hashVal.Item("AVP_MISD_TEXT") = ""
                    p_hashVal.Item("AVP_MISD_NAME") = ""
                    p_hashVal.Item("AVP_MISD_ADDR1") = ""
                    p_hashVal.Item("AVP_MISD_ISOPAYS") = ""
            End Select

            'fin payement advice


            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdxmlmode", ""), "CITI") = 0 AndAlso String.Compare(m_strHostCurrCode, "RU") = 0 Then

                ' VAT status impacts
                Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdRUvatstatus", "NO")
                    ' VAT fields are only checked for a CITI profile whose debit account's country
                    ' is RU; every other record has STATUS_TVA and AMOUNT_TVA cleared. Under
                    ' VdRUvatstatus YES the status is mandatory and must be 1 to 6; without it
                    ' both fields are cleared, so the amount check sees an empty amount.
                    Case "YES"
                        m_strVippn = p_hashVal.Item("STATUS_TVA").ToString
                        If String.IsNullOrEmpty(m_strVippn) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_STATUS_TVA_IMP_ERR1", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            Select Case m_strVippn
                                Case "1", "2", "3", "4", "5", "6"
                                Case Else
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_STATUS_TVA_IMP_ERR2", "", p_hwdRjFile, "vdom")
                                    p_blnSuccess = False
                                    Exit Sub
                            End Select
                        End If
                    Case Else
                        p_hashVal.Item("STATUS_TVA") = ""
                        p_hashVal.Item("AMOUNT_TVA") = ""
                End Select
                'impacts VAT Amount
                m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdRUvatamount", 0)

                m_strVippn = p_hashVal.Item("AMOUNT_TVA").ToString
                If String.IsNullOrEmpty(m_strVippn) Then
                    ' An empty VAT amount is refused only for statuses 1, 5 and 6; every other
                    ' status, including an empty one, accepts it.
                    Select Case p_hashVal.Item("STATUS_TVA").ToString
                        Case "1", "5", "6"
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONT_TVA_IMP_ERR2", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        Case Else
                    End Select
                Else
                    ' The VAT amount is re-printed like AMOUNT before its length check, and text
                    ' CDbl cannot read is rejected. VdRUvatamount defaults to 0, so without it any
                    ' non-empty VAT amount is rejected.
                    If Not IsNumeric(m_strVippn) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONT_TVA_IMP_ERR3", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    m_lngAmount = CDbl(m_strVippn)
                    m_strVippn = m_lngAmount.ToString
                    If m_strVippn.Length > m_intRet Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONT_TVA_IMP_ERR1", m_intRet.ToString, p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        If Not IsValidAmount(m_strVippn) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONT_TVA_IMP_ERR3", "", p_hwdRjFile, "vdom")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ' VdRUvatamount désactivé
                p_hashVal.Item("STATUS_TVA") = ""
                p_hashVal.Item("AMOUNT_TVA") = ""
            End If


            ''doc REF
            'mantis 0010035 : DOCREF was remplaced by DEBTOREFINFO
            m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vddocref", 0)
            ' DOCREF is kept only when Vddocref gives a positive limit and cleared otherwise.
            If m_intRet > 0 Then
                m_strVippn = p_hashVal.Item("DOCREF").ToString
                If (Not String.IsNullOrEmpty(m_strVippn)) AndAlso (m_strVippn.Length > m_intRet) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DOCREF_ERR", m_intRet.ToString(), p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                End If
            Else
                p_hashVal("DOCREF") = ""
            End If


            ' declarant direct / Direct declarer      

            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "CRG") = 0 And _
               String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vddecdirect", "YES"), "YES") = 0 Then
                'verif flexible de la valeur du param direct declarant
                m_strVippn = p_hashVal.Item("DIRECT_DECLARANT").ToString
                ' This value is read only for a CRG profile with Vddecdirect at YES, its fallback;
                ' it must then be "0" or "1" and defaults to "0". Every other profile forces it to
                ' "0".
                If Not String.IsNullOrEmpty(m_strVippn) Then
                    If m_strVippn <> "0" AndAlso m_strVippn <> "1" Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_VALEUR_DECLARANT_DIRECT_INCORRECTE", "", p_hwdRjFile, "vdom")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                Else
                    p_hashVal("DIRECT_DECLARANT") = "0"
                End If
            Else
                p_hashVal("DIRECT_DECLARANT") = "0"
            End If

            ' The declaration fields are checked only when DIRECT_DECLARANT is "0"; with "1" they
            ' are all cleared and GOODS_BUY is set to "0".
            If String.Compare(p_hashVal("DIRECT_DECLARANT").ToString(), "0") = 0 Then
                ' CRG profiles use a country-specific free-text limit for debit accounts in FR, PT
                ' or NL; everything else uses Vdfreetext. Example: CRG with country PT reads
                ' Vdptfreetext.
                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "CRG") = 0 Then
                    If String.Compare(m_strHostCurrCode, "FR") = 0 Then
                        m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfrfreetext", 0)
                    ElseIf String.Compare(m_strHostCurrCode, "PT") = 0 Then
                        m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdptfreetext", 0)
                    ElseIf String.Compare(m_strHostCurrCode, "NL") = 0 Then
                        m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdnlfreetext", 0)
                    Else
                        m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfreetext", 0)
                    End If
                Else
                    m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdfreetext", 0)

                End If

                m_strVippn = p_hashVal.Item("TEXTELIBRE").ToString
                ' A TEXTELIBRE longer than the limit rejects the record; only when it fits do the
                ' motive, country, goods and identifier checks run.
                If (Not String.IsNullOrEmpty(m_strVippn)) AndAlso (m_strVippn.Length > m_intRet) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", m_intRet.ToString(), p_hwdRjFile, "vdom")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    'verif Economic motive obligatoire si le statut de residence du donneur d'ordre et du beneficiaire differe

                    Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdecoreason", "NO")
                        ' The economic motive matters only when the ordering party's and the
                        ' beneficiary's residence flags differ: a non-empty ECO_MOTIF must then be
                        ' accepted by IsEcomotifES (debit country ES outside SEPA mode) or
                        ' IsEcomotif, both given vdopenecoreason, while an empty one is not
                        ' rejected. Equal flags clear it. Example: 0 against 1 checks the motive,
                        ' 1 against 1 clears it.
                        Case "YES"
                            'verif du motif economique
                            If CInt(m_strOrgNFsCountry) <> CInt(m_strBenefNonResident) Then
                                m_strVippn = p_hashVal.Item("ECO_MOTIF").ToString
                                If Not String.IsNullOrEmpty(m_strVippn) Then
                                    If String.Compare(m_strHostCurrCode, "ES") = 0 AndAlso String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "VdPAYMULmode", ""), "SEPA") <> 0 Then
                                        If Not IsEcomotifES(m_strVippn, GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "vdopenecoreason", "NO")) Then
                                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vdom")
                                            p_blnSuccess = False
                                            Exit Sub
                                        End If
                                    Else
                                        If Not IsEcomotif(m_strVippn, GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "vdopenecoreason", "NO")) Then
                                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vdom")
                                            p_blnSuccess = False
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Else
                                p_hashVal("ECO_MOTIF") = ""
                            End If
                        ' With Vdecoreason off, strict control rejects a non-empty motive;
                        ' otherwise the motive is kept as imported.
                        Case Else
                            If m_blnStrictCtrl Then
                                If Not String.IsNullOrEmpty(p_hashVal.Item("ECO_MOTIF").ToString) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vdom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            End If
                    End Select
                    ' country
                    Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vdcountry", "NO")
                        ' A non-empty COUNTRY must pass IsCountryCode when the residence flags
                        ' differ and is cleared when they match; an empty one is accepted. With
                        ' Vdcountry off only strict control acts, rejecting a non-empty value.
                        Case "YES"
                            'param pays
                            m_strVippn = p_hashVal.Item("COUNTRY").ToString
                            If Not String.IsNullOrEmpty(m_strVippn) Then
                                'verif du pays de declaration si statut de residence du benef <> celui du donneur d'ordre
                                If CInt(m_strOrgNFsCountry) <> CInt(m_strBenefNonResident) Then
                                    If Not IsCountryCode(m_strVippn) Then
                                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vdom")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                Else
                                    p_hashVal.Item("COUNTRY") = ""
                                End If
                            End If
                        Case Else
                            If m_blnStrictCtrl Then
                                If Not String.IsNullOrEmpty(p_hashVal.Item("COUNTRY").ToString) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLARA", "", p_hwdRjFile, "vdom")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            End If
                    End Select

                    ' flag buy goods 
                    Select Case GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vddeclarationgoods", "NO")
                        ' GOODS_BUY never rejects a record: a value other than "0" or "1", an
                        ' empty value, or the setting off all become "0".
                        Case "YES"
                            m_strVippn = p_hashVal.Item("GOODS_BUY").ToString
                            If Not String.IsNullOrEmpty(m_strVippn) Then
                                If m_strVippn <> "0" AndAlso m_strVippn <> "1" Then
                                    p_hashVal.Item("GOODS_BUY") = "0"
                                End If
                            Else
                                p_hashVal("GOODS_BUY") = "0"
                            End If
                        Case Else
                            p_hashVal("GOODS_BUY") = "0"
                    End Select
                    ' NIF 
                    m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vddeclarationnif", 0)
                    ' NIF, NOF and ISIN each keep an optional value limited by their own setting,
                    ' and a setting of 0 clears the field.
                    If m_intRet > 0 Then
                        m_strVippn = p_hashVal.Item("NIF").ToString
                        If Not String.IsNullOrEmpty(m_strVippn) Then
                            If m_strVippn.Length > m_intRet Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DECLARATION_NIF_CTRLERR", m_intRet.ToString(), p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    Else
                        p_hashVal("NIF") = ""
                    End If

                    ' NOF
                    m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vddeclarationnof", 0)
                    If m_intRet > 0 Then
                        m_strVippn = p_hashVal.Item("NOF").ToString
                        If Not String.IsNullOrEmpty(m_strVippn) Then
                            If m_strVippn.Length > m_intRet Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DECLARATION_NOF_CTRLERR", m_intRet.ToString(), p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    Else
                        p_hashVal("NOF") = ""
                    End If

                    ' ISIN
                    m_intRet = GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "Vddeclarationisin", 0)
                    If m_intRet > 0 Then
                        m_strVippn = p_hashVal.Item("ISIN").ToString
                        If Not String.IsNullOrEmpty(m_strVippn) Then
                            If m_strVippn.Length > m_intRet Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DECLARATION_ISIN_CTRLERR", m_intRet.ToString(), p_hwdRjFile, "vdom")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    Else
                        p_hashVal("ISIN") = ""
                    End If
                End If
            Else
                p_hashVal("COUNTRY") = ""
                p_hashVal("ECO_MOTIF") = ""
                p_hashVal("TEXTELIBRE") = ""
                p_hashVal("ISIN") = ""
                p_hashVal("NOF") = ""
                p_hashVal("NIF") = ""
                p_hashVal("GOODS_BUY") = "0"
            End If

            'Associated date /
            m_objDateTime = m_objDateTime.AddSeconds(1)
            ' m_objDateTime lives outside this method and moves one second forward per inserted
            ' record, so records of one run get distinct DATE_TIME_CREAT values, which the
            ' read-back query depends on. The escaped format yields an ODBC timestamp literal of
            ' the form {ts 'yyyy-MM-dd HH:mm:ss'} with invariant digits, inserted and compared as
            ' raw SQL.
            p_hashVal("DATE_TIME_CREAT") = m_objDateTime.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            'Bulk-component level / vdrr
            ' vdpr
            m_enumerator = p_hashVal.GetEnumerator
            ' Every key of p_hashVal except the five excluded here becomes a column of VIR. Column
            ' and value are appended in the same step, so both lists stay aligned whatever order
            ' the Hashtable yields; each other key must also exist in p_hashType.
            While m_enumerator.MoveNext
                If String.Compare(m_enumerator.Key.ToString, "IDTRSVIR") <> 0 AndAlso String.Compare(m_enumerator.Key.ToString, "PAYEE_GROUP") <> 0 AndAlso String.Compare(m_enumerator.Key.ToString, "NUMTRN") <> 0 AndAlso String.Compare(m_enumerator.Key.ToString, "LIB_REMISE") <> 0 AndAlso String.Compare(m_enumerator.Key.ToString, "BENEF_LABEL") <> 0 Then
                    m_strVippn = ""
                    If m_SbFields.Length = 0 Then
                        m_SbFields.Append(m_enumerator.Key.ToString)
                    Else
                        m_SbFields.Append(",")
                        m_SbFields.Append(m_enumerator.Key.ToString)
                    End If

                    If String.Compare(m_enumerator.Key.ToString, "REC_DATE") = 0 Then
                        ' REC_DATE is sent as the ODBC scalar function now(), so the database
                        ' supplies its own current time.
                        m_strVippn = "{fn now()}"
                    ElseIf String.Compare(m_enumerator.Key.ToString, "DATE_TIME_CREAT") = 0 Then
                        m_strVippn = m_enumerator.Value.ToString
                    Else
                        m_strVippn = m_enumerator.Value.ToString
                        ' FormatValue gets the raw text and the type stored in p_hashType for the
                        ' same key; the value appended is whatever m_strVippn holds after the
                        ' call.
                        FormatValue(m_strVippn, p_hashType.Item(m_enumerator.Key.ToString).ToString())
                    End If
                    If m_SbValues.Length = 0 Then
                        m_SbValues.Append(m_strVippn.ToString)
                    Else
                        m_SbValues.Append(",")
                        m_SbValues.Append(m_strVippn.ToString)
                    End If
                End If
            End While
            ' The insert runs outside any inner Try, so a database error here goes to the outer
            ' handler instead of becoming a rejection.
            m_SbSqlCmd.Append(" INSERT INTO VIR (")
            m_SbSqlCmd.Append(m_SbFields.ToString)
            m_SbSqlCmd.Append(") VALUES (")
            m_SbSqlCmd.Append(m_SbValues)
            m_SbSqlCmd.Append(")")
            p_oCmd.CommandText = m_SbSqlCmd.ToString
            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
            m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)

            ' The new IDTRSVIR is found by RANDOM, the batch id and the creation timestamp; the
            ' first matching row is read, and an empty result makes the field read fail into the
            ' outer handler.
            m_SbSqlCmd.Append("select IDTRSVIR from VIR where RANDOM = ")
            m_SbSqlCmd.Append(m_SqlNumber(p_hashVal.Item("RANDOM").ToString))
            m_SbSqlCmd.Append(" AND IDBATCH = ")
            m_SbSqlCmd.Append(p_lngIdBatch.ToString)
            m_SbSqlCmd.Append(" AND DATE_TIME_CREAT = ")
            m_SbSqlCmd.Append(p_hashVal.Item("DATE_TIME_CREAT").ToString)
            p_oCmd.CommandText = m_SbSqlCmd.ToString
            m_oRs = p_oCmd.Execute
            m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
            m_lngIdTrsVir = CLng(m_oRs.Fields("IDTRSVIR").Value)
            m_oRs.Close()
            m_oRs = Nothing

            'si modif ss CPRD, on met à jour ss VIRTS
            If p_hashVal.Item("IDTRSOP").ToString <> "" Then
                'alimentation ds la table BENEF_TMP
                m_SbSqlCmd.Append("UPDATE BENEF_TMP SET")
                ' When IDTRSOP is set, the BENEF_TMP rows tied to the import's IDTRSVIR are moved
                ' to the new VIR id through IDTRSVIRPROD and detached from the import id.
                m_SbSqlCmd.Append(" IDTRSVIR = NULL ,")
                m_SbSqlCmd.Append("IDTRSVIRPROD = ")
                m_SbSqlCmd.Append(m_lngIdTrsVir)
                m_SbSqlCmd.Append(" WHERE IDTRSVIR = ")
                m_SbSqlCmd.Append(m_SqlNumber(p_hashVal.Item("IDTRSVIR").ToString))
                p_oCmd.CommandText = m_SbSqlCmd.ToString
                m_oRs = p_oCmd.Execute
                m_SbSqlCmd.Remove(0, m_SbSqlCmd.Length)
            End If

            'update dttransact table  etat 0-->2=objet
            m_UpdateStatus(p_oCmd, m_lngIdTrsVir.ToString, p_hashVal.Item("STATUS").ToString, p_hashVal.Item("ACCT_FROM").ToString,
             p_hashVal.Item("AMOUNT").ToString, p_hashVal.Item("CURRENCY_AMOUNT").ToString, p_hashVal.Item("OP_DATE").ToString,
             p_hashVal.Item("BENEF_NAME").ToString, p_hashVal.Item("PAYE").ToString, p_hashVal.Item("OP_DATE_INIT").ToString, "")

            'url associé
            If GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "vdurldoc", 0) = 1 Then
                ' By now the VIR row exists and m_UpdateStatus has been called with the new id,
                ' the status and the main fields. p_blnSuccess is set True so a False coming back
                ' from m_CtrlII_urlvir means that control failed.
                p_blnSuccess = True
                m_CtrlII_urlvir(p_oCmd, p_hashVal, "vdom", m_lngIdTrsVir, p_hwdRjFile, p_blnSuccess, p_i)
                If Not p_blnSuccess Then
                    Exit Sub
                End If
            End If

            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, m_strProformName, "vdinvoicestructuredmode", "NO"), "YES") = 0 Then
                ' The invoice control is shared between formats; this table maps its generic vx
                ' setting names to this format's vd profile keys.
                Dim htblinvoices As New Hashtable
                htblinvoices.Add("vxinvoicelibstructured", "vdinvoicelibstructured")
                htblinvoices.Add("vxinvoicerefstructured", "vdinvoicerefstructured")
                htblinvoices.Add("vxinvoicedatestructured", "vdinvoicedatestructured")
                htblinvoices.Add("vxinvoiceamountstructured", "vdinvoiceamountstructured")
                htblinvoices.Add("vxinvoicebenefrefstructured", "vdinvoicebenefrefstructured")
                htblinvoices.Add("vxinvoicexmltype", "vdinvoicexmltype")
                htblinvoices.Add("vxinvoicexmltypeforpayee", "vdinvoicexmltypeforpayee")
                htblinvoices.Add("vxinvoiceaddinfo", "vdinvoiceaddinfo")
                htblinvoices.Add("vxurldoc", "vdurldoc")

                p_blnSuccess = True
                m_CtrlII_invoices(htblinvoices, p_hashVal, p_oCmd, p_blnSuccess, p_hwdRjFile, p_i, p_lngIdBatch, "vdom", m_strProformName, m_lngIdTrsVir)
                htblinvoices = Nothing
                ' As with the URL control, a failure here is reported only through p_blnSuccess
                ' after the VIR row has been inserted.
                If Not p_blnSuccess Then
                    Exit Sub
                End If
            End If

            ' Reached only when every check and both optional follow-up controls have succeeded.
            p_blnSuccess = True
        Catch ex As Exception
            ' Exceptions not turned into rejections end here: the recordset is released and a COM
            ' exception prefixed [3011] is raised. The stack trace, wrapped in an XML comment
            ' marker, is attached only while WriteStackTrace is False; it is then set True, so
            ' later errors carry the message alone.
            FreeDbContext(m_oRs, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3011]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[3011]" + ex.Message)
            End If
        Finally
            ' Runs on every exit, including each early Exit Sub after a rejection, so any
            ' recordset still open is handed to FreeDbContext.
            FreeDbContext(m_oRs, Nothing, Nothing, 0)
            m_enumerator = Nothing
            m_SbFields = Nothing
            m_SbValues = Nothing
            m_strVippn = Nothing
            m_strProformName = Nothing
            m_strOrgNFsCountry = Nothing
            m_strBenefNonResident = Nothing
            m_strHostCurrCode = Nothing
            m_strAcctBank = Nothing
            m_strBenefNFsCountry = Nothing
            m_strHostCountry = Nothing
            m_strHostTypeDev = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' renvoie la valeur numerique sous forme de litteral SQL, ou NULL si elle n'est pas numerique
    ''' </summary>
    Private Shared Function m_SqlNumber(ByVal p_strValue As String) As String
        ' Example: " 12.50 " trims to 12.50 and returns "12.50"; "1,234" is read by
        ' NumberStyles.Number as a thousands group and returns "1234"; an empty string, "abc" or
        ' Nothing return the bare word NULL, which callers append unquoted.
        Dim l_decValue As Decimal
        If p_strValue IsNot Nothing AndAlso Decimal.TryParse(p_strValue.Trim, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, l_decValue) Then
            ' The invariant culture keeps a period as decimal separator whatever the server
            ' culture, and Decimal keeps the parsed scale, so trailing zeros such as in 12.50
            ' survive.
            Return l_decValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function
#End Region

End Class
