#Region "Imports"
Imports ADODB
Imports System.IO
Imports System.Text
Imports System.Globalization
#End Region

Partial Public Class ImplIMP
    Inherits BASE

#Region "m_CtrlII_chq"
    ''' <summary>
    ''' Checks one cheque record (transaction type 5) held in p_hashVal against the database and the
    ''' entity's payment profile, then writes it to VIR and its follow-up tables. p_i identifies the
    ''' record in every rejection line written to p_hwdRjFile with the "chq" tag. Checks run in a
    ''' fixed order and the first failure sets p_blnSuccess to False and leaves at once. Several
    ''' steps rewrite p_hashVal (IDPROFIL, PAYEUR, ACCT_FROM, FINALITY, IMP_FRAIS, DATE_TIME_CREAT),
    ''' and every remaining key later becomes a VIR column, so those rewrites reach the inserted
    ''' row.
    ''' </summary>
    Private Sub m_CtrlII_chq(ByRef p_hashType As Hashtable, ByRef p_hashVal As Hashtable, ByRef p_oCmd As ADODB.Command, ByRef p_blnSuccess As Boolean, ByRef p_hwdRjFile As StreamWriter, ByRef p_hwdRptFile As StreamWriter, ByVal p_i As Integer, ByVal p_lngIdBatch As Long)

        ' One builder is reused for every statement in this method, so each successful Execute is
        ' followed by Remove(0, Length); otherwise the next query would be appended to the
        ' previous text.
        Dim l_strSQLQuery As New System.Text.StringBuilder("", 4096)
        ' l_strSQLFields and l_strSQLValues are filled together in one pass over p_hashVal near
        ' the end, so the column list and value list stay in the same order.
        Dim l_strSQLFields As New System.Text.StringBuilder("", 4096)
        Dim l_strSQLValues As New System.Text.StringBuilder("", 4096)
        Dim l_strTemp As String = ""
        Dim l_strProfileName As String = Nothing
        Dim l_lngIdTrans As Long
        Dim l_strBenefResident As String = Nothing
        Dim l_strBenefCountry As String = Nothing
        Dim l_strTmp As String = Nothing
        Dim l_strBankCountry As String = Nothing
        Dim l_rstTmp As ADODB.Recordset = Nothing
        ' Holds the integer MAJAUTBENEF read from OPT_IMPORT2, despite the Boolean-style prefix; 0
        ' selects the existing-beneficiary path, any other value the incorporation path.
        Dim l_blnExistBenef As Integer
        Dim l_blnNotIncorpBenef As Boolean = False
        ' Reused as the maximum length for each profile-controlled field in turn (reference,
        ' amount, reason, free text, invoice fields), so it is reassigned before every check.
        Dim l_intMaskLen As Integer
        Dim l_intConvRibTiers As Integer
        Dim l_intDeductCodeBic As Integer
        Dim l_intCodeBenefOnly As Integer
        Dim l_strURL As String = Nothing
        ' Maximum beneficiary label length read from the profile key Chqthpnamemaxlength; used in
        ' both the existing-beneficiary and the incorporation paths.
        Dim l_intBenefLabelMaxLength As Integer = 0
        Dim l_hashTraverse As System.Collections.IDictionaryEnumerator = Nothing

        Try
            '------------------------
            '
            '   Recuperation des valeurs passees par le web service
            '
            '-------------------------
            'type de transaction
            l_strTemp = p_hashVal("VIR_TYPE").ToString
            ' An empty VIR_TYPE and a VIR_TYPE other than "5" are reported with different
            ' rejection codes, so the two checks stay separate.
            If String.IsNullOrEmpty(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSA", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            ' The comparison is exact, so values such as " 5" or "05" are rejected as a wrong
            ' transaction type.
            If String.Compare(l_strTemp, "5") <> 0 Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSAC", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            'Rustine
            If String.IsNullOrEmpty(p_hashVal("IDCAT").ToString) Then
                p_hashVal("IDCAT") = ""
            End If

            ' A non-empty IDCAT must be digits with optional surrounding whitespace, e.g. " 42 "
            ' passes and "4A" is rejected; the value is then appended unquoted into the numeric
            ' comparisons of the category, profile and import-option queries.
            If Not String.IsNullOrEmpty(p_hashVal("IDCAT").ToString) AndAlso _
               Not System.Text.RegularExpressions.Regex.IsMatch(p_hashVal("IDCAT").ToString, "^\s*[0-9]+\s*$") Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            '1- Tables CAT_TRANS_PAY et  AUTOACCTRANS
            l_strSQLQuery.Append("Select IDCAT from CAT_TRANS_PAY where TYPETRANS=5 and IDCAT= ")
            ' The category must be a type-5 category of the current entity and must not appear in
            ' AUTOACCTRANS for the current user; either condition failing leaves the recordset
            ' empty.
            l_strSQLQuery.Append(p_hashVal("IDCAT").ToString)
            l_strSQLQuery.Append(" and VPNAME ='")
            l_strSQLQuery.Append(Entity_Name)
            l_strSQLQuery.Append("' and IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
            l_strSQLQuery.Append(User_Name)
            l_strSQLQuery.Append("')")

            ' Each query runs inside its own Try so a database error becomes a rejection line
            ' carrying ex.Message for this record instead of reaching the outer handler.
            Try
                p_oCmd.CommandText = l_strSQLQuery.ToString
                l_rstTmp = p_oCmd.Execute()
                l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
            Catch ex As Exception
                l_rstTmp = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End Try

            ' No row means the category is unknown, not a cheque category, or blocked for this
            ' user; all three give the same rejection code.
            If l_rstTmp.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            Else
                l_rstTmp.Close()
                l_rstTmp = Nothing
            End If

            '2- Table SIGN_ENT: BANKEMET
            l_strTemp = p_hashVal("BANKEMET").ToString

            ' BANKEMET is mandatory; when present it must name an ENTITE row with TYPE_PARTENAIRE
            ' = 1. Single quotes are doubled and the value trimmed before it is placed inside the
            ' SQL literal.
            If Not String.IsNullOrEmpty(l_strTemp) Then
                l_strSQLQuery.Append("Select VPNAME from ENTITE where VPNAME = '")
                l_strSQLQuery.Append(l_strTemp.Replace("'", "''").Trim)
                l_strSQLQuery.Append("' and TYPE_PARTENAIRE = 1")
                Try
                    p_oCmd.CommandText = l_strSQLQuery.ToString
                    l_rstTmp = p_oCmd.Execute()
                    l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                Catch ex As Exception
                    l_rstTmp = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                ' An empty result and an empty BANKEMET use two distinct codes (IDS_BANQUE_EMET
                ' versus IDS_BANQUE_EMETT), so the report tells missing from unknown.
                If l_rstTmp.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMET", "", p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    l_rstTmp.Close()
                    l_rstTmp = Nothing
                End If
            Else
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMETT", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            '3- Table SIGN_ENT: DONORDRE
            l_strTemp = p_hashVal("DONORDRE").ToString

            ' DONORDRE is mandatory and must exist as a SIGN_ENT row; only the existence of the
            ' row decides acceptance here.
            If Not String.IsNullOrEmpty(l_strTemp) Then
                l_strSQLQuery.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                l_strSQLQuery.Append(l_strTemp.Replace("'", "''").Trim)
                l_strSQLQuery.Append("'")
                Try
                    p_oCmd.CommandText = l_strSQLQuery.ToString
                    l_rstTmp = p_oCmd.Execute()
                    l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                Catch ex As Exception
                    l_rstTmp = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                If l_rstTmp.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DOR", "", p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End If
                If String.IsNullOrEmpty(CInt(l_rstTmp.Fields("NONRESIDENT").Value).ToString) Then
                End If
                l_rstTmp.Close()
                l_rstTmp = Nothing
            Else
                ' Missing DONORDRE is reported with IDS_DONNEUR_DORD, distinct from
                ' IDS_DONNEUR_DOR used for a value not found.
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DORD", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            '4- Table PROFIL_PAY : ( IDCAT & BANKEMET )
            l_strSQLQuery.Append("Select IDPROFIL,PROFORMNAME from PROFIL_PAY where TYPETRANS=5 and VPNAME='")
            l_strSQLQuery.Append(Entity_Name)
            l_strSQLQuery.Append("' AND CODEAGENCE=N'")
            ' The profile is selected by entity, type 5, the trimmed BANKEMET as CODEAGENCE and
            ' the category, so the same category can map to different profiles per issuing bank.
            l_strSQLQuery.Append(p_hashVal("BANKEMET").ToString.Replace("'", "''").Trim)
            l_strSQLQuery.Append("' AND CATEGORIE=")
            l_strSQLQuery.Append(p_hashVal("IDCAT").ToString)

            Try
                p_oCmd.CommandText = l_strSQLQuery.ToString
                l_rstTmp = p_oCmd.Execute()
                l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
            Catch ex As Exception
                l_rstTmp = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End Try

            ' Without a matching profile no later check can read its settings, so the record is
            ' rejected here; when several rows match, only the first one is used.
            If l_rstTmp.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAS_DE_PROF", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            ' PROFORMNAME is the key for every GetValueProfilEx call below; IDPROFIL is written
            ' into p_hashVal so it is carried into the VIR insert along with the other keys.
            l_strProfileName = l_rstTmp.Fields("PROFORMNAME").Value.ToString
            p_hashVal("IDPROFIL") = l_rstTmp.Fields("IDPROFIL").Value.ToString
            l_rstTmp.Close()
            l_rstTmp = Nothing

            ' Read before the beneficiary step because both beneficiary paths need it.
            l_intBenefLabelMaxLength = GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "Chqthpnamemaxlength", 35)

            '5- Table OPT_IMPORT : ( MAJAUTBEN et IDCAT )
            l_strSQLQuery.Append("Select MAJAUTBENEF,CONVRIBTIERS,DEDUCTCODEBIC,CODEBENEFONLY from OPT_IMPORT2 where VPNAME = '")
            ' OPT_IMPORT2 is looked up by entity and category; its flags decide whether the
            ' beneficiary must already exist or may be incorporated, and how the incorporation
            ' routine treats RIB and BIC.
            l_strSQLQuery.Append(Entity_Name)
            l_strSQLQuery.Append("' and IDCAT=")
            l_strSQLQuery.Append(p_hashVal("IDCAT").ToString)

            Try
                p_oCmd.CommandText = l_strSQLQuery.ToString
                l_rstTmp = p_oCmd.Execute()
                l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
            Catch ex As Exception
                l_rstTmp = Nothing

                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End Try

            '-----------------------------------------------------------------------------------
            'Traiter le cas ou le benef ne doit pas etre incorpore dans la table benef
            '-----------------------------------------------------------------------------------
            If Not l_rstTmp.EOF Then
                ' MAJAUTBENEF is converted directly, so a NULL in that column raises an error that
                ' reaches the outer handler.
                l_blnExistBenef = CInt(l_rstTmp.Fields("MAJAUTBENEF").Value)

                ' DBNull.Value.ToString yields an empty string, so NULL CONVRIBTIERS and
                ' DEDUCTCODEBIC columns read as 0 here.
                If String.IsNullOrEmpty(l_rstTmp.Fields("CONVRIBTIERS").Value.ToString) Then
                    l_intConvRibTiers = 0
                Else
                    l_intConvRibTiers = CInt(l_rstTmp.Fields("CONVRIBTIERS").Value)
                End If

                If String.IsNullOrEmpty(l_rstTmp.Fields("DEDUCTCODEBIC").Value.ToString) Then
                    l_intDeductCodeBic = 0
                Else
                    l_intDeductCodeBic = CInt(l_rstTmp.Fields("DEDUCTCODEBIC").Value)
                End If

                If Not String.IsNullOrEmpty(l_rstTmp.Fields("CODEBENEFONLY").Value.ToString) Then
                    l_intCodeBenefOnly = CInt(l_rstTmp.Fields("CODEBENEFONLY").Value)
                End If
            Else
                ' Without an OPT_IMPORT2 row for this category, the beneficiary is treated as one
                ' that must already exist and both conversion flags are 0.
                l_blnExistBenef = 0
                l_intConvRibTiers = 0
                l_intDeductCodeBic = 0
            End If
            ' Closed in both branches, since l_rstTmp is set in the Try above even when the
            ' recordset is empty.
            l_rstTmp.Close()
            l_rstTmp = Nothing

            If l_blnExistBenef = 0 Then
                'le beneficiaire ne doit pas etre incorpore
                l_strTemp = p_hashVal("BENEF_NAME").ToString
                ' On this path BENEF_NAME is required and must match a BENEF row of the current
                ' entity.
                If String.IsNullOrEmpty(l_strTemp) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_NON_RE", "", p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End If

                l_strSQLQuery.Append("Select BENEF_NON_RESIDENT,BENEF_BANK_COUNTRY,BENEF_LABEL from BENEF where BENEF_NAME = N'")
                l_strSQLQuery.Append(l_strTemp.Replace("'", "''").Trim)
                l_strSQLQuery.Append("' and VPNAME = '")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("'")

                Try
                    p_oCmd.CommandText = l_strSQLQuery.ToString
                    l_rstTmp = p_oCmd.Execute()
                    l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                Catch ex As Exception
                    l_rstTmp = Nothing

                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                If l_rstTmp.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_INEXIS", "", p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End If
                ' BENEF_NON_RESIDENT and BENEF_BANK_COUNTRY come from the stored beneficiary; a
                ' NULL residency reads as "0", and the bank country is compared with the debit
                ' account's country further down.
                l_strBenefResident = l_rstTmp.Fields("BENEF_NON_RESIDENT").Value.ToString
                If String.IsNullOrEmpty(l_strBenefResident) Then
                    l_strBenefResident = "0"
                End If
                l_strBenefCountry = l_rstTmp.Fields("BENEF_BANK_COUNTRY").Value.ToString

                ' The length limit on the incoming BENEF_LABEL applies only when the stored
                ' beneficiary has a non-NULL BENEF_LABEL; e.g. with the limit at 35, a
                ' 36-character label is rejected and the limit is put in the report.
                If (Not l_rstTmp.Fields("BENEF_LABEL").Value Is System.DBNull.Value) AndAlso (p_hashVal("BENEF_LABEL").ToString.Length > l_intBenefLabelMaxLength) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", l_intBenefLabelMaxLength.ToString, p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End If

                l_rstTmp.Close()
                l_rstTmp = Nothing
            Else
                'le beneficiaire doit etre incorpore dans la table benef
                m_CtrlIIBenefFromVirImp(p_hashVal, l_blnNotIncorpBenef, p_oCmd, p_i, _
                                        l_intConvRibTiers, l_intDeductCodeBic, p_hwdRjFile, _
                                        "chq", l_strBenefResident, p_hwdRptFile, _
                                        l_strBenefCountry, l_intBenefLabelMaxLength)

                ' The routine writes its own rejection line, so only the success flag is set here.
                If l_blnNotIncorpBenef Then
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If

            '6- Tables GRP_BENEF  et  AUTOACCBENE : ( PAYEE_GROUP )
            l_strTemp = p_hashVal("PAYEE_GROUP").ToString
            ' PAYEE_GROUP is optional; when given it must name a group of the current entity that
            ' the current user is not blocked from in AUTOACCBENE.
            If Not String.IsNullOrEmpty(l_strTemp) Then
                l_strSQLQuery.Append("Select IDGRP from GRP_BENEF where LIBELLE =N'")
                l_strSQLQuery.Append(l_strTemp.Replace("'", "''").Trim)
                l_strSQLQuery.Append("' and VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' and IDGRP not in (select IDGRP from AUTOACCBENE where VUNAME='")
                l_strSQLQuery.Append(User_Name)
                l_strSQLQuery.Append("')")

                Try
                    p_oCmd.CommandText = l_strSQLQuery.ToString
                    l_rstTmp = p_oCmd.Execute()
                    l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                Catch ex As Exception
                    l_rstTmp = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                If l_rstTmp.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_GROUPE_DE_BE", "", p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    '- Lors de la creation d'un groupe le membre du  groupe devient autorise a l'utilisateur vuname mais 
                    '  la table autoaccbene ne fait pas référence a vpname... c'est une fonctionnalité qui deviendra buggé si
                    '  on introduisait le multi-entités dans le produit virement 
                    l_strSQLQuery.Append("insert into GRP_BENEF_LIST (IDGRP,VPNAME,BENEF_NAME) values (")
                    ' Adds the beneficiary to the group; the insert's outcome does not change the
                    ' record's acceptance.
                    l_strSQLQuery.Append(l_rstTmp.Fields("IDGRP").Value.ToString)
                    l_strSQLQuery.Append(", '")
                    l_strSQLQuery.Append(Entity_Name)
                    l_strSQLQuery.Append("',N'")
                    l_strSQLQuery.Append(p_hashVal("BENEF_NAME").ToString.Replace("'", "''"))
                    l_strSQLQuery.Append("' )")
                    Try
                        p_oCmd.CommandText = l_strSQLQuery.ToString
                        p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                        l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                    Catch ex As Exception
                        ' The builder is cleared on failure too, because the next statement is
                        ' built in the same builder and would otherwise start with this insert's
                        ' text.
                        l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                    End Try
                    l_rstTmp.Close()
                    l_rstTmp = Nothing
                End If
            End If

            'Récupération du payeur en personne morale
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqonbehalfof", "NO"), "YES") = 0 Then
                l_strTemp = p_hashVal("PAYEUR").ToString

                If Not String.IsNullOrEmpty(l_strTemp) Then
                    l_strSQLQuery.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                    l_strSQLQuery.Append(l_strTemp.Replace("'", "''").Trim)
                    l_strSQLQuery.Append("'")

                    Try
                        p_oCmd.CommandText = l_strSQLQuery.ToString
                        l_rstTmp = p_oCmd.Execute()
                        l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                    Catch ex As Exception
                        l_rstTmp = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "chq")
                        p_blnSuccess = False
                        Exit Sub
                    End Try

                    If l_rstTmp.EOF Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYEUR_INEX", "", p_hwdRjFile, "chq")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    If String.IsNullOrEmpty(CInt(l_rstTmp.Fields("NONRESIDENT").Value).ToString) Then
                    End If
                    l_rstTmp.Close()
                    l_rstTmp = Nothing
                Else
                    p_hashVal("PAYEUR") = p_hashVal("DONORDRE").ToString
                End If
            Else
                p_hashVal("PAYEUR") = p_hashVal("DONORDRE").ToString
            End If

            '7- Tables CPTE  et  TYPE_CPTE : ( DEBITACCOUNTHOLDER et ACCT_FROM)
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqdebitaccountholder", "NO"), "YES") = 0 Then
                l_strSQLQuery.Append("Select COMPTE,LIBBANK,TYPE_CPTE.TYPE_TRANSACTION,AGENCE.CODEPAYS,CPTE.COMPTE from CPTE,TYPE_CPTE,AGENCE where TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE and VPNAME = '")
                l_strSQLQuery.Append(p_hashVal("PAYEUR").ToString.Replace("'", "''"))
                l_strSQLQuery.Append("' and (COMPTE=N'")
                l_strSQLQuery.Append(p_hashVal("ACCT_FROM").ToString.Replace("'", "''"))
                l_strSQLQuery.Append("' OR CRITERE_ECLATEMENT=N'")
                l_strSQLQuery.Append(p_hashVal("ACCT_FROM").ToString.Replace("'", "''").Trim)
                l_strSQLQuery.Append("')")
            Else
                l_strSQLQuery.Append("Select COMPTE,LIBBANK,TYPE_CPTE.TYPE_TRANSACTION,AGENCE.CODEPAYS,CPTE.COMPTE from CPTE,TYPE_CPTE,AGENCE where TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE and VPNAME = '")
                l_strSQLQuery.Append(p_hashVal("DONORDRE").ToString.Replace("'", "''"))
                l_strSQLQuery.Append("' and (COMPTE=N'")
                l_strSQLQuery.Append(p_hashVal("ACCT_FROM").ToString.Replace("'", "''"))
                l_strSQLQuery.Append("' OR CRITERE_ECLATEMENT=N'")
                l_strSQLQuery.Append(p_hashVal("ACCT_FROM").ToString.Replace("'", "''").Trim)
                l_strSQLQuery.Append("')")
            End If

            Try
                p_oCmd.CommandText = l_strSQLQuery.ToString
                l_rstTmp = p_oCmd.Execute()
                l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
            Catch ex As Exception
                l_rstTmp = Nothing

                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End Try

            ' No matching account for the holder rejects the record; when several match, only the
            ' first row is read.
            If l_rstTmp.EOF Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_A_DEBIT", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If
            ' ACCT_FROM is replaced by the trimmed COMPTE of the found account, so a value that
            ' matched through CRITERE_ECLATEMENT is stored as the real account number.
            p_hashVal("ACCT_FROM") = l_rstTmp.Fields("COMPTE").Value.ToString.Trim
            ' The account type's TYPE_TRANSACTION must be 2 or 3; e.g. 1 or 4 gives
            ' IDS_CPTDB_TYPE.
            If (CInt(l_rstTmp.Fields("TYPE_TRANSACTION").Value) <> 2) And (CInt(l_rstTmp.Fields("TYPE_TRANSACTION").Value) <> 3) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If
            ' LIBBANK (held in l_strBankCountry) is checked against BANKEMET below, and the
            ' agency's CODEPAYS (held in l_strTmp) against the beneficiary's bank country.
            l_strBankCountry = l_rstTmp.Fields("LIBBANK").Value.ToString.Trim
            l_strTmp = l_rstTmp.Fields("CODEPAYS").Value.ToString.Trim
            l_rstTmp.Close()
            l_rstTmp = Nothing

            ' When chqalldebitaccount is "NO", the debit account's LIBBANK must equal the trimmed
            ' BANKEMET exactly; any other setting skips this check.
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqalldebitaccount", "NO"), "NO") = 0 Then
                If String.Compare(l_strBankCountry, p_hashVal("BANKEMET").ToString.Trim) <> 0 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DEBITER_NOT_IN_THE_BANK", "", p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If
            'Vérification du caractère domestique du compte bénéficiaire par rapport au compte à débiter.
            If String.Compare(l_strTmp, l_strBenefCountry) <> 0 Then
                If Not IsDomesticPayment(l_strTmp, l_strBenefCountry, GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "ChqDebitedCreditedAccountCountryRules", "")) Then
                    ' Si condition non respecté, passage de la condition sur le CODEPAYS entre les deux comptes
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_CARACTERE_DOMESTIQUE_NON_RESPECTE", "", p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If
            '8- Traitement des valeurs d'origines
            'REFERENCE
            '- reference
            l_intMaskLen = GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqreference", 12)
            l_strTemp = p_hashVal("REFERENCE").ToString
            If l_intMaskLen > 0 And String.IsNullOrEmpty(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_N", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If
            If l_strTemp.Length > l_intMaskLen Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_RE", l_intMaskLen.ToString, p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            'MONTANT ET DEVISE
            'Montant
            l_intMaskLen = GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqamount", 0)
            l_strTemp = p_hashVal("AMOUNT").ToString
            If String.IsNullOrEmpty(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If
            ' IsNumeric runs before CDbl so that the conversion below cannot fail on non-numeric
            ' text.
            If Not IsNumeric(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If
            ' The length is measured on the CDbl round trip under the current culture, not on the
            ' input text; e.g. with "." as decimal separator "1500.50" becomes "1500.5", length 6,
            ' which must not exceed chqamount. p_hashVal("AMOUNT") keeps the original text.
            l_strTemp = CDbl(l_strTemp).ToString
            If l_strTemp.Length > l_intMaskLen Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MO", l_intMaskLen.ToString, p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If
            ' IsValidAmount is applied to the normalized text from CDbl, not to the raw input.
            If Not IsValidAmount(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            'Devise
            l_strTemp = p_hashVal("CURRENCY_AMOUNT").ToString
            If String.IsNullOrEmpty(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEVISE_NON_", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If
            ' A non-empty currency must also pass IsCurrencyCode; empty and invalid values use
            ' different codes.
            If Not IsCurrencyCode(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DEVISE_", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            'VALUE DATE AND OPERATION DATE
            'Operation Date
            l_strTemp = p_hashVal("OP_DATE").ToString
            If String.IsNullOrEmpty(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_DEXECUTION", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            ' OP_DATE must be non-empty and pass IsValidDate before m_CtrlOpDate sees it.
            If Not IsValidDate(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            ' A True result from m_CtrlOpDate means rejection; no rejection line is written here
            ' for that case.
            If m_CtrlOpDate(l_strTemp, p_oCmd, p_hashVal, _
                            p_i, p_hwdRjFile, "chq") Then
                p_blnSuccess = False
                Exit Sub
            End If

            ' Value Date
            l_strTemp = p_hashVal("VAL_DATE").ToString
            ' VAL_DATE has no separate emptiness check; acceptance rests entirely on IsValidDate.
            If Not IsValidDate(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_VALDATE", "", p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            ' Finality Code
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqfinality", "NO"), "YES") = 0 Then
                'Finality code autorisé
                l_strTemp = p_hashVal("FINALITY").ToString
                Select Case l_strTemp
                    Case "0"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqfinalitystandard", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "chq")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case "1"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqfinalitysalary", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "chq")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "2"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqfinalitysupplier", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "chq")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "3"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqfinalitypension", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "chq")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case Else
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "chq")
                        p_blnSuccess = False
                        Exit Sub
                End Select
            Else
                p_hashVal("FINALITY") = "0"
            End If

            'REASONS
            l_intMaskLen = GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqreason", 0)
            l_strTemp = p_hashVal("MOTIF").ToString

            ' The reason is optional; a non-empty MOTIF longer than chqreason is rejected, so a
            ' limit of 0 rejects every non-empty reason.
            If (Not String.IsNullOrEmpty(l_strTemp)) AndAlso (l_strTemp.Length > l_intMaskLen) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MOT", l_intMaskLen.ToString, p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            '9 - Gestion Imputation frais
            l_strTemp = p_hashVal("IMP_FRAIS").ToString
            ' With chqfees "YES", IMP_FRAIS is required and must be "1" or "2". Otherwise a
            ' non-empty value is rejected only under m_blnStrictCtrl; in every other case
            ' IMP_FRAIS is stored as "0".
            Select Case GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqfees", "NO")
                Case "YES"
                    If String.IsNullOrEmpty(l_strTemp) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DE", "", p_hwdRjFile, "chq")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        If l_strTemp <> "1" AndAlso l_strTemp <> "2" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "chq")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                Case Else
                    If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(l_strTemp) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES_", "", p_hwdRjFile, "chq")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        p_hashVal("IMP_FRAIS") = "0"
                    End If
            End Select

            'FREE TEXT
            l_intMaskLen = GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqfreetext", 0)
            ' Free text follows the same rule as the reason: optional, and bounded by chqfreetext
            ' when present.
            l_strTemp = p_hashVal("TEXTELIBRE").ToString

            If (Not String.IsNullOrEmpty(l_strTemp)) AndAlso (l_strTemp.Length > l_intMaskLen) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", l_intMaskLen.ToString, p_hwdRjFile, "chq")
                p_blnSuccess = False
                Exit Sub
            End If

            ' The shared m_objDateTime advances one second per accepted record, so records written
            ' in one run get different creation timestamps; the IDTRSVIR lookup below relies on
            ' this value.
            m_objDateTime = m_objDateTime.AddSeconds(1)
            ' Backslashes escape t, s and the quotes, so the result is an ODBC timestamp literal
            ' of the form {ts 'yyyy-MM-dd HH:mm:ss'} that goes into the SQL text unchanged.
            p_hashVal("DATE_TIME_CREAT") = m_objDateTime.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)

            'FORMATAGES FINAUX
            l_hashTraverse = p_hashVal.GetEnumerator
            ' Every key of p_hashVal except IDTRSVIR, PAYEE_GROUP, NUMTRN and LIB_REMISE becomes a
            ' VIR column. Hashtable order is not fixed, but column and value are appended in the
            ' same iteration, so the two lists stay aligned.
            Do While l_hashTraverse.MoveNext()
                If String.Compare(l_hashTraverse.Key.ToString, "IDTRSVIR") <> 0 And _
                   String.Compare(l_hashTraverse.Key.ToString, "PAYEE_GROUP") <> 0 And _
                   String.Compare(l_hashTraverse.Key.ToString, "NUMTRN") <> 0 And _
                   String.Compare(l_hashTraverse.Key.ToString, "LIB_REMISE") <> 0 Then
                    l_strTemp = ""
                    If l_strSQLFields.Length = 0 Then
                        l_strSQLFields.Append(l_hashTraverse.Key.ToString)
                    Else
                        l_strSQLFields.Append(",")
                        l_strSQLFields.Append(l_hashTraverse.Key.ToString)
                    End If
                    ''PATCH
                    If String.Compare(l_hashTraverse.Key.ToString, "REC_DATE") = 0 Then
                        ' REC_DATE gets the ODBC function {fn now()}, so the database supplies the
                        ' value instead of the incoming one.
                        l_strTemp = "{fn now()}"
                    ElseIf String.Compare(l_hashTraverse.Key.ToString, "DATE_TIME_CREAT") = 0 Then
                        l_strTemp = l_hashTraverse.Value.ToString
                    Else
                        l_strTemp = l_hashTraverse.Value.ToString

                        ' FormatValue gets the value and the column type stored in p_hashType
                        ' under the same key, so p_hashType must hold every key inserted here; a
                        ' missing key fails on ToString and reaches the outer handler.
                        FormatValue(l_strTemp, p_hashType(l_hashTraverse.Key.ToString).ToString)
                    End If
                    If l_strSQLValues.Length = 0 Then
                        l_strSQLValues.Append(l_strTemp.ToString)
                    Else
                        l_strSQLValues.Append(",")
                        l_strSQLValues.Append(l_strTemp.ToString)
                    End If
                End If
            Loop

            'INSERT INTO TABLE  : VIR 
            l_strSQLQuery.Append(" INSERT INTO VIR (")
            l_strSQLQuery.Append(l_strSQLFields.ToString)
            l_strSQLQuery.Append(") VALUES (")
            l_strSQLQuery.Append(l_strSQLValues)
            l_strSQLQuery.Append(")")
            p_oCmd.CommandText = l_strSQLQuery.ToString
            ' This insert has no inner Try, so a database error here goes to the outer handler and
            ' raises a COM exception instead of writing a rejection line.
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            l_strSQLQuery.Remove(0, l_strSQLQuery.Length)

            'RECUPERATION IDTRSVIR
            l_strSQLQuery.Append("select IDTRSVIR from VIR where RANDOM = ")
            l_strSQLQuery.Append(m_ToSqlNumber(p_hashVal("RANDOM").ToString))
            l_strSQLQuery.Append(" AND IDBATCH = ")
            l_strSQLQuery.Append(p_lngIdBatch.ToString)
            l_strSQLQuery.Append(" AND DATE_TIME_CREAT = ")
            l_strSQLQuery.Append(p_hashVal("DATE_TIME_CREAT").ToString)
            p_oCmd.CommandText = l_strSQLQuery.ToString
            l_rstTmp = p_oCmd.Execute()
            l_strSQLQuery.Remove(0, l_strSQLQuery.Length)

            ' Reads the first matching row directly, so the lookup must find the row just
            ' inserted.
            l_lngIdTrans = CLng(l_rstTmp.Fields("IDTRSVIR").Value)
            l_rstTmp.Close()
            l_rstTmp = Nothing

            'Renseigner le champ AUTSTATUS
            m_UpdateStatus(p_oCmd, l_lngIdTrans.ToString, p_hashVal("STATUS").ToString,
                           p_hashVal("ACCT_FROM").ToString, p_hashVal("AMOUNT").ToString,
                           p_hashVal("CURRENCY_AMOUNT").ToString,
                           p_hashVal("OP_DATE").ToString, p_hashVal("BENEF_NAME").ToString,
                           "", p_hashVal("OP_DATE_INIT").ToString, "")

            '-- Tables  : URLDOC
            If (GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqurldoc", 0) = 1) Then
                p_blnSuccess = True
                m_CtrlII_urlvir(p_oCmd, p_hashVal, "chq", l_lngIdTrans, p_hwdRjFile, p_blnSuccess, p_i)
                If Not p_blnSuccess Then
                    Exit Sub
                End If
            End If

            'INVOICE STRUCTURED
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqinvoicestructuredmode", "NO"), "YES") = 0 Then
                Dim l_decSumPaidAmount As Decimal = 0D
                Dim l_strDate As String = Nothing
                Dim l_strPaidAmt As String = Nothing
                Dim l_intCpt As Integer
                Dim l_tb_strInvoiceInsertQuery() As String = Nothing

                ' Invoice detail lines are read from FACT_VIRCOM_TMP by the IDTRSVIR sent with the
                ' record (excluded from the VIR insert), while the rows written below use the new
                ' l_lngIdTrans. At least one line is required in this mode.
                l_strSQLQuery.Append("SELECT * FROM FACT_VIRCOM_TMP WHERE IDTRSVIR = ")
                l_strSQLQuery.Append(m_ToSqlNumber(p_hashVal("IDTRSVIR").ToString))
                p_oCmd.CommandText = l_strSQLQuery.ToString
                l_rstTmp = p_oCmd.Execute()
                l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                If l_rstTmp.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DETA_FACT_NR", "", p_hwdRjFile, "chq")
                    p_blnSuccess = False
                    Exit Sub
                End If

                ' l_intCpt indexes the pending insert array and, plus one, becomes NUMLIGFACT, so
                ' lines are numbered 1, 2, 3 in recordset order.
                l_intCpt = 0
                While Not l_rstTmp.EOF
                    Dim l_strType As String = ""
                    Dim l_strSign1 As String = ""
                    l_strURL = ""

                    ' l_strType and l_strSign1 are reset for each row, then handed to
                    ' DeductFactTypeSign with the row's SIGNE value and the chqinvoicesign
                    ' setting; the sign check and the insert use what they hold after this call.
                    DeductFactTypeSign(l_strType, l_strSign1, "chq", _
                                       "NO", GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqinvoicesign", "NO"), _
                                       "NO", "", l_rstTmp.Fields("SIGNE").Value.ToString, "")
                    'Label
                    l_intMaskLen = GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqinvoicelabel", 15)
                    l_strTemp = l_rstTmp.Fields("LIBELLE").Value.ToString
                    If (Not String.IsNullOrEmpty(l_strTemp)) AndAlso (l_strTemp.Length > l_intMaskLen) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_LI", l_intMaskLen.ToString, p_hwdRjFile, "chq")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                    'SIGN
                    If GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqinvoicesign", "NO") = "YES" Then
                        ' With chqinvoicesign "YES", each line's sign must be "1" or "2"; an empty
                        ' sign and an out-of-range sign use different codes.
                        If Not String.IsNullOrEmpty(l_strSign1) Then
                            If (l_strSign1 <> "1") AndAlso (l_strSign1 <> "2") Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_SIGNE_FACTU", "", p_hwdRjFile, "chq")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Else
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_SIGNE_FACTUR", "", p_hwdRjFile, "chq")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If

                    'REFINTERNE
                    l_intMaskLen = GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqinvoiceintref", 15)
                    l_strTemp = l_rstTmp.Fields("REFINTERNE").Value.ToString
                    If (Not String.IsNullOrEmpty(l_strTemp)) AndAlso (l_strTemp.Length > l_intMaskLen) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_REF", l_intMaskLen.ToString, p_hwdRjFile, "chq")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                    'REFBENEF
                    l_intMaskLen = GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqinvoicebenefref", 15)
                    l_strTemp = l_rstTmp.Fields("REFBENEF").Value.ToString
                    If (Not String.IsNullOrEmpty(l_strTemp)) AndAlso (l_strTemp.Length > l_intMaskLen) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_REFE", l_intMaskLen.ToString, p_hwdRjFile, "chq")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                    'DateSais
                    Select Case GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqinvoicedate", "NO")
                        Case "YES"
                            ' With chqinvoicedate "YES", DATESAIS is required and must pass
                            ' IsValidDate once rendered as MM-dd-yyyy; with the option off, the
                            ' column is inserted as null.
                            If String.IsNullOrEmpty(l_rstTmp.Fields("DATESAIS").Value.ToString) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_EMISSI", "", p_hwdRjFile, "chq")
                                p_blnSuccess = False
                                Exit Sub
                            Else
                                If Not IsValidDate(CDate(l_rstTmp.Fields("DATESAIS").Value).ToString("MM-dd-yyyy")) Then
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE_", "", p_hwdRjFile, "chq")
                                    p_blnSuccess = False
                                    Exit Sub
                                Else
                                    'Valeur à récupérer est inserée pour l'insertion globale du lot
                                    l_strDate = CDate(l_rstTmp.Fields("DATESAIS").Value).ToString("MM-dd-yyyy")
                                    ' The MM-dd-yyyy text is cut by fixed positions (month at 0–1,
                                    ' day at 3–4, year at 6–9) and reassembled as an ODBC {ts
                                    ' 'yyyy-MM-dd 00:00:00'} literal, with midnight as the time.
                                    l_strDate = "{ts '" & l_strDate.Substring(6, 4) & "-" & l_strDate.Substring(0, 2) & "-" & l_strDate.Substring(3, 2) & " 00:00:00'}"
                                End If
                            End If
                        Case Else
                            l_strDate = "null"
                    End Select

                    'MontantPaye
                    Select Case GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqinvoicepaidamount", "NO")
                        Case "YES"
                            ' With chqinvoicepaidamount "YES", MONTANTPAYE is required and must
                            ' pass IsValidAmount; the SQL text comes from AmountToSql, while the
                            ' running total uses AmountToDbl.
                            l_strTemp = l_rstTmp.Fields("MONTANTPAYE").Value.ToString
                            If String.IsNullOrEmpty(l_strTemp) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_PAYE_", "", p_hwdRjFile, "chq")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If Not IsValidAmount(l_strTemp) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_PAYE_I", "", p_hwdRjFile, "chq")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            l_strPaidAmt = AmountToSql((l_strTemp))
                            ' Sign "1" adds the paid amount and any other sign subtracts it; e.g.
                            ' lines of 100 with sign 1 and 30 with sign 2 give a total of 70.
                            If String.Compare(l_strSign1, "1") = 0 Then
                                l_decSumPaidAmount += CDec(AmountToDbl(l_strTemp))
                            Else
                                l_decSumPaidAmount -= CDec(AmountToDbl(l_strTemp))
                            End If
                        Case Else
                            l_strPaidAmt = "null"
                    End Select

                    ' chqurldoc equal to 2 takes a URL from each invoice line, quoted with single
                    ' quotes doubled; NULL, or any other setting, inserts null.
                    If GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqurldoc", 0) = 2 Then
                        If l_rstTmp.Fields("URL").Value Is DBNull.Value Then
                            l_strURL = "null"
                        Else
                            l_strURL = "'" & l_rstTmp.Fields("URL").Value.ToString.Replace("'", "''") & "'"
                        End If
                    Else
                        l_strURL = "null"
                    End If

                    ' The array grows by one per line, and statements are only collected here, so
                    ' no FACT_VIRCOM row is written until every line has passed its checks.
                    ReDim Preserve l_tb_strInvoiceInsertQuery(l_intCpt)
                    l_strSQLQuery.Append("INSERT INTO FACT_VIRCOM (VUNAME,VPNAME,SIGNE,NUMLIGFACT,IDTRSVIR,TYPE,LIBELLE,REFINTERNE,DATESAIS,MONTANTPAYE,REFBENEF,MONTANTFACTURE,JUSTIFICATION,URL) VALUES ('")
                    l_strSQLQuery.Append(l_rstTmp.Fields("VUNAME").Value.ToString)
                    l_strSQLQuery.Append("','")
                    l_strSQLQuery.Append(l_rstTmp.Fields("VPNAME").Value.ToString)
                    l_strSQLQuery.Append("',")
                    l_strSQLQuery.Append(l_strSign1)
                    l_strSQLQuery.Append(",")
                    l_strSQLQuery.Append(CStr(l_intCpt + 1))
                    l_strSQLQuery.Append(",")
                    l_strSQLQuery.Append(l_lngIdTrans.ToString)
                    l_strSQLQuery.Append(",")
                    l_strSQLQuery.Append(l_strType)
                    l_strSQLQuery.Append(",N'")
                    l_strSQLQuery.Append(l_rstTmp.Fields("LIBELLE").Value.ToString.Replace("'", "''"))
                    l_strSQLQuery.Append("',N'")
                    l_strSQLQuery.Append(l_rstTmp.Fields("REFINTERNE").Value.ToString.Replace("'", "''"))
                    l_strSQLQuery.Append("',")
                    l_strSQLQuery.Append(l_strDate)
                    l_strSQLQuery.Append(",")
                    l_strSQLQuery.Append(l_strPaidAmt)
                    l_strSQLQuery.Append(",N'")
                    l_strSQLQuery.Append(l_rstTmp.Fields("REFBENEF").Value.ToString.Replace("'", "''"))
                    l_strSQLQuery.Append("',null,null,")
                    l_strSQLQuery.Append(l_strURL)
                    l_strSQLQuery.Append(")")
                    l_tb_strInvoiceInsertQuery(l_intCpt) = l_strSQLQuery.ToString
                    l_strSQLQuery.Remove(0, l_strSQLQuery.Length)

                    l_intCpt += 1
                    l_rstTmp.MoveNext()
                End While

                l_rstTmp.Close()
                l_rstTmp = Nothing
                ' Runs the collected inserts in line order; the paid-amount total is compared only
                ' after they have been executed.
                If Not l_tb_strInvoiceInsertQuery Is Nothing Then
                    For l_intCpt = 0 To l_tb_strInvoiceInsertQuery.Length - 1
                        p_oCmd.CommandText = l_tb_strInvoiceInsertQuery(l_intCpt)
                        p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    Next
                End If

                Select Case GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqinvoicepaidamount", "NO")
                    Case "YES"
                        ' With signed invoices the signed total must equal AMOUNT exactly;
                        ' without, only magnitudes are compared, e.g. a total of -70 against an
                        ' AMOUNT of 70 passes.
                        If GetValueProfilEx(Service_Name, Dsn_App, l_strProfileName, "chqinvoicesign", "NO") = "YES" Then
                            If Not l_decSumPaidAmount = CDec(AmountToDbl(p_hashVal("AMOUNT").ToString)) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_MONTANT_T", "", p_hwdRjFile, "chq")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Else
                            If Not Math.Abs(l_decSumPaidAmount) = Math.Abs(CDec(AmountToDbl(p_hashVal("AMOUNT").ToString))) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_MONTANT_T", "", p_hwdRjFile, "chq")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                End Select
            End If

            ' Reached only when every check passed and all writes completed.
            p_blnSuccess = True
        Catch ex As Exception
            Dim l_cmdST As ADODB.Command = Nothing
            Dim l_connST As ADODB.Connection = Nothing

            ' Releases the recordset left open by the failing step before the exception is raised.
            FreeDbContext(l_rstTmp, l_cmdST, l_connST, 0)

            ' The stack trace is added, between comment markers, only to the first error raised
            ' while WriteStackTrace is False; later errors carry only the [3014] prefix and
            ' message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3014]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3014]" & ex.Message)
            End If
        Finally
            ' Runs on every exit path, including the early rejections that leave a recordset open.
            FreeDbContext(l_rstTmp, Nothing, Nothing, 0)
            l_hashTraverse = Nothing
            l_strSQLFields = Nothing
            l_strSQLValues = Nothing
            l_strTemp = Nothing
            l_strProfileName = Nothing
            l_strBenefResident = Nothing
            l_strBenefCountry = Nothing
            l_strTmp = Nothing
            l_strBankCountry = Nothing
            l_strURL = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Throws FormatException when the text is Nothing or does not parse as an invariant-culture
    ''' decimal (NumberStyles.Float allows a sign, a decimal point, an exponent and surrounding
    ''' whitespace); otherwise returns the input text unchanged, e.g. "12345" comes back as "12345"
    ''' and "12a" throws.
    ''' </summary>
    Private Shared Function m_ToSqlNumber(ByVal p_strValue As String) As String
        Dim l_decValue As Decimal
        If p_strValue Is Nothing OrElse _
           Not Decimal.TryParse(p_strValue, NumberStyles.Float, CultureInfo.InvariantCulture, l_decValue) Then
            Throw New FormatException("Invalid numeric value: " & p_strValue)
        End If
        Return p_strValue
    End Function
#End Region

End Class
