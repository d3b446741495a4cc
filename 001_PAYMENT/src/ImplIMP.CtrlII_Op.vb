' Validates one debit operation record of type 7, held as field name to value pairs in p_hashVal,
' against the database reference tables, then inserts it into ORDERPAYDATA. The checks run in a
' fixed order: operation type, payer against order giver, category options and payee, order giver,
' registered or auto-created beneficiary, payer, debit account, beneficiary name, reference,
' amount, currency and date. The first failing check writes a rejection through m_GenXmlRptRejet,
' sets p_blnSuccess to False and leaves the method. After the insert, the generated IDTRSVIR is
' read back and passed to m_UpdateStatus and, when invoices are attached, to m_CtrlII_invoices.
' Every query shares the single StringBuilder l_strSQL, which is cleared after each successful
' execute, and m_IsNumericLiteral guards each value placed unquoted into SQL.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Text
Imports ADODB

Partial Public Class ImplIMP : Inherits BASE

#Region "Control de type II sur la table objet des opérations de débit"
    ''' <summary>
    ''' p_hashType gives the column type for each key in p_hashVal and is used only when formatting
    ''' INSERT values. p_i identifies the record in rejection reports, and p_lngIdBatch is used to
    ''' find the inserted row again. p_blnSuccess becomes True only after the insert, the status
    ''' update and any invoice checks succeed. p_hashVal is changed in place: IDCAT, BENEF_NAME and
    ''' DATE_TIME_CREAT may be rewritten.
    ''' </summary>
    Private Sub m_CtrlII_op(ByRef p_hashType As Hashtable, ByRef p_hashVal As Hashtable, ByRef p_oCmd As ADODB.Command, ByRef p_blnSuccess As Boolean, ByRef p_hwdRjFile As IO.StreamWriter, ByRef p_hwdRptFile As IO.StreamWriter, ByVal p_i As Integer, ByVal p_lngIdBatch As Long)
        ' l_strSQL is reused for every statement and is emptied with Remove right after each
        ' successful Execute, so each query starts from an empty buffer. The other two builders
        ' collect the INSERT column list and value list in the same pass so that they stay
        ' aligned.
        Dim l_strSQL As New StringBuilder("", 4096)
        Dim l_strSQLFields As New StringBuilder("", 4096)
        Dim l_strSQLVals As New StringBuilder("", 4096)

        Dim l_strVal As String = ""
        Dim l_strBenefRIBPaye As String = Nothing
        Dim l_strNonResidentPaye As String = Nothing
        Dim l_strBenefCodeBic As String = Nothing
        Dim l_rs As ADODB.Recordset = Nothing
        ' Holds the MAJAUTBENEF option of the category, with 0 standing for a missing option. It
        ' selects which beneficiary branch runs at the step below.
        Dim l_blnMajAutBenef As Integer
        Dim l_blnErr As Boolean = False
        Dim l_enumKey As IDictionaryEnumerator = Nothing

        ' Used only to obtain the CP entity name for the category filter, then released.
        Dim l_objORDERPAY As New ImplORDERPAY

        Try
            'Récupération du type de l'opération de débit
            l_strVal = p_hashVal.Item("VIR_TYPE").ToString
            If (String.IsNullOrEmpty(l_strVal)) Then
                'I.1 - IDS_TYPE_DE_TRANSA : Type d'opération absent
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSA", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            ' Ordinal comparison, so only the exact text "7" passes; " 7" or "07" is rejected.
            If (String.Compare(l_strVal, "7") <> 0) Then
                'I.2 - IDS_TYPE_DE_TRANSAC : Type d'opération incorrect
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSAC", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If

            Dim l_intChaineTaille1 As Integer
            Dim l_lngIdTRS As Long
            Dim l_intConvRibTiers, l_intDeductCodeBic As Integer

            ' When CP_Type is not 1, the NAME_CP of the DONORDRE entity must equal PAYEUR exactly.
            ' Only the database value is trimmed, so a PAYEUR with a trailing space fails.
            If (CP_Type <> 1) Then
                'I.4 - IDS_PAYEUR_PAS_IDENTIC : Payeur et donneur d'ordre pas identiques
                l_strSQL.Append("SELECT NAME_CP FROM ENTITE where VPNAME = '")
                l_strSQL.Append(p_hashVal.Item("DONORDRE").ToString.Trim.Replace("'", "''"))
                l_strSQL.Append("'")

                ' A failing query is turned into an IDS_ERREUR_DE_R rejection carrying the
                ' provider message, not into an exception. Each lookup below follows the same
                ' pattern.
                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    l_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch e As Exception
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                ' A missing entity row and a null NAME_CP give the same rejection as a payer
                ' mismatch.
                If (l_rs.EOF OrElse l_rs.Fields("NAME_CP").Value Is DBNull.Value) Then
                    l_rs.Close()
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYEUR_NOT_DONORDRE", "", p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If (String.Compare(l_rs.Fields("NAME_CP").Value.ToString().Trim(), p_hashVal.Item("PAYEUR").ToString()) <> 0) Then
                    l_rs.Close()
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYEUR_NOT_DONORDRE", "", p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    l_rs.Close()
                    l_rs = Nothing
                End If
            End If

            ' A value that renders as empty, for example DBNull, is stored back as a real empty
            ' string. The numeric check below then rejects it, because m_IsNumericLiteral returns
            ' False on empty input.
            If (String.IsNullOrEmpty(p_hashVal.Item("IDCAT").ToString())) Then
                'Si l'on est sur une vxcategorie, champs idcat ignoré donc vide
                p_hashVal .Item("IDCAT") =""
            End If

            ' IDCAT is placed unquoted in the WHERE clause, so it must parse as a plain invariant
            ' number. "12" passes, while "12a" or "" is rejected as an unknown category.
            If (Not m_IsNumericLiteral(p_hashVal.Item("IDCAT").ToString())) Then
                'La catégorie n'existe pas
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If

            ' I.3 - IDS_CATEGORIE_DE_TRA : La catégorie de la transaction n'existe pas
            l_strSQL.Append("SELECT OPT_IMPORT2.MAJAUTBENEF,BENEF.BENEF_NON_RESIDENT,BENEF.BENEF_RIB,OPT_IMPORT2.CONVRIBTIERS,OPT_IMPORT2.DEDUCTCODEBIC,BENEF.VALIDTIERS FROM CAT_TRANS_PAY ")
            l_strSQL.Append(" LEFT OUTER JOIN OPT_IMPORT2 ON (OPT_IMPORT2.VPNAME = '")
            l_strSQL.Append(Entity_Name)
            l_strSQL.Append("' AND OPT_IMPORT2.IDCAT=CAT_TRANS_PAY.IDCAT) LEFT OUTER JOIN BENEF ON (BENEF.VPNAME='")
            ' The payee is looked up under CP_Name when CP_Type is not 1, otherwise under
            ' Entity_Name. The beneficiary check further down uses the same rule.
            If (CP_Type <> 1) Then
                l_strSQL.Append(CP_Name)
            Else
                l_strSQL.Append(Entity_Name)
            End If
            l_strSQL.Append("' and BENEF.BENEF_NAME=N'")
            l_strSQL.Append(p_hashVal.Item("PAYE").ToString.Replace("'", "''").Trim)
            l_strSQL.Append("') WHERE CAT_TRANS_PAY.IDCAT=")
            l_strSQL.Append(p_hashVal.Item("IDCAT").ToString())
            l_strSQL.Append(" AND ")
            ' The category must also satisfy the filter that GetCatTransPayClauseForOp builds for
            ' operation type "7", the CP type and the entities. A category that exists but fails
            ' the filter is also reported as nonexistent.
            l_strSQL.Append(GetCatTransPayClauseForOp("7", "CAT_TRANS_PAY", CP_Type, l_objORDERPAY.ImplCPEntityName(Entity_Name, p_oCmd), Entity_Name))
            l_objORDERPAY = Nothing

            Try
                p_oCmd.CommandText = l_strSQL.ToString
                l_rs = p_oCmd.Execute
                l_strSQL.Remove(0, l_strSQL.Length)
            Catch e As Exception
                l_rs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End Try

            If l_rs.EOF Then
                'La catégorie n'existe pas
                l_rs.Close()
                l_rs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            Else
                ' Null option columns from the outer join render as "" and default to 0. Example:
                ' with no OPT_IMPORT2 row for the entity, MAJAUTBENEF becomes 0 and the
                ' registered-beneficiary branch is taken.
                If (String.IsNullOrEmpty(l_rs.Fields("MAJAUTBENEF").Value.ToString())) Then
                    l_blnMajAutBenef = 0
                Else
                    l_blnMajAutBenef = l_rs.Fields("MAJAUTBENEF").Value
                End If

                If (String.IsNullOrEmpty(l_rs.Fields("CONVRIBTIERS").Value.ToString())) Then
                    l_intConvRibTiers = 0
                Else
                    l_intConvRibTiers = l_rs.Fields("CONVRIBTIERS").Value
                End If

                If (String.IsNullOrEmpty(l_rs.Fields("DEDUCTCODEBIC").Value.ToString())) Then
                    l_intDeductCodeBic = 0
                Else
                    l_intDeductCodeBic = l_rs.Fields("DEDUCTCODEBIC").Value
                End If

                ' Both values are "" when no BENEF row matched. The RIB is compared later with the
                ' BENEF_TMP RIB, and the non-resident flag is passed to m_CtrlIIBenefFromVirImp.
                l_strNonResidentPaye = l_rs.Fields("BENEF_NON_RESIDENT").Value.ToString()
                l_strBenefRIBPaye = l_rs.Fields("BENEF_RIB").Value.ToString()

                ' Only an explicit VALIDTIERS of 0 rejects here. Null, meaning no payee row,
                ' passes this check and is handled by the beneficiary checks below.
                If Not (l_rs.Fields("VALIDTIERS").Value Is System.DBNull.Value) AndAlso CType(l_rs.Fields("VALIDTIERS").Value, Integer) = 0 Then
                    ' Bénéficiaire pas actif
                    l_rs.Close()
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_NON_ACTIF", "", p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If
            l_rs.Close()
            l_rs = Nothing

            'I.4 - IDS_DONNEUR_DIFF : La valeur du donneur d'ordre ne correspond pas à celle de l'identifiant demandé
            l_strVal = p_hashVal.Item("DONORDRE").ToString
            ' The order giver must equal Entity_Name exactly, using an ordinal comparison without
            ' trimming.
            If (String.Compare(l_strVal, Entity_Name) <> 0) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DIFF", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            ' An empty DONORDRE can reach the Else branch only when Entity_Name is empty too,
            ' because the comparison above rejects it otherwise.
            If (Not String.IsNullOrEmpty(l_strVal)) Then
                l_strSQL.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                l_strSQL.Append(l_strVal.Trim.Replace("'", "''"))
                l_strSQL.Append("'")

                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    l_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch e As Exception
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                ' The order giver also needs a SIGN_ENT row; only its existence is tested.
                If (l_rs.EOF) Then
                    'I.5 - IDS_DONNEUR_DOR : Le donneur d'ordre n'existe pas
                    l_rs.Close()
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DOR", "", p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                End If
                l_rs.Close()
                l_rs = Nothing
            Else
                'I.5 - IDS_DONNEUR_DOR : Le donneur d'ordre n'existe pas
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DORD", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If

            ' The registered-beneficiary path runs when the category does not allow automatic
            ' beneficiary update (option 0 or missing), or when CP_Type is not 1 and CP_Name is
            ' set. Otherwise, with CP_Type = 1, the beneficiary is handled by
            ' m_CtrlIIBenefFromVirImp. When CP_Type is not 1, CP_Name is empty and the option is
            ' non-zero, neither branch runs.
            If (l_blnMajAutBenef = 0 OrElse (CP_Type <> 1 AndAlso Not CP_Name="") ) Then
                'Si la categorie autorise le bénéficiaire à ne pas être enregistré

                If (String.IsNullOrEmpty(p_hashVal.Item("PAYE").ToString())) Then
                    'I.6 - IDS_PAYE_NON_RE : Bénéficiaire non renseigné
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_NON_RE", "", p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    ' An empty RIB means the join found no BENEF row for PAYE, or the row has no
                    ' RIB.
                    If (String.IsNullOrEmpty(l_strBenefRIBPaye)) Then
                        'I.7 - IDS_PAYE_INEXIS : Bénéficiaire inexistant
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_INEXIS", "", p_hwdRjFile, "op")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If

                ' IDTRSVIR is placed unquoted in the next query, so it must be numeric.
                If (Not m_IsNumericLiteral(p_hashVal.Item("IDTRSVIR").ToString())) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BANC", "", p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                End If

                ' BENEF_TMP holds the RIB taken from the data file for this operation. It must
                ' match the registered payee RIB exactly, using an ordinal, case-sensitive
                ' comparison.
                l_strSQL.Append("SELECT BENEF_RIB FROM BENEF_TMP WHERE IDTRSOP = ")
                l_strSQL.Append(p_hashVal.Item("IDTRSVIR").ToString())


                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    l_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch e As Exception
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                ' A missing BENEF_TMP row counts as an empty RIB and is rejected just below.
                If l_rs.EOF Then
                    l_strVal = ""
                Else
                    l_strVal = l_rs.Fields("BENEF_RIB").Value.ToString()
                End If
                l_rs.Close()
                l_rs = Nothing

                If (String.IsNullOrEmpty(l_strVal)) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BANC", "", p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    If (String.Compare(l_strVal, l_strBenefRIBPaye) <> 0) Then
                        'I.9 - IDS_IDENTIFIANT_BANCA : Identifiant bancaire du bénéficiaire pas identique dans les fichiers paramètre et données
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BANCA", "", p_hwdRjFile, "op")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            ElseIf CP_Type = 1 Then
                '' maintenant si le client autorise la creation on les creer comme avant

                Call m_CtrlIIBenefFromVirImp(p_hashVal, l_blnErr, p_oCmd, p_i, l_intConvRibTiers, l_intDeductCodeBic, p_hwdRjFile, "op", l_strNonResidentPaye, p_hwdRptFile, l_strBenefCodeBic, 140)

                If l_blnErr = True Then
                    p_blnSuccess = False
                    Exit Sub
                End If


            End If

            ' The payer named in PAYEUR must exist in SIGN_ENT, whatever beneficiary branch ran.
            l_strVal = p_hashVal.Item("PAYEUR").ToString
            l_strSQL.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
            l_strSQL.Append(l_strVal.Trim.Replace("'", "''"))
            l_strSQL.Append("'")

            Try
                p_oCmd.CommandText = l_strSQL.ToString
                l_rs = p_oCmd.Execute
                l_strSQL.Remove(0, l_strSQL.Length)
            Catch e As Exception
                l_rs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End Try

            If (l_rs.EOF) Then
                'I.9 - IDS_PAYEUR_INEX : Le payeur n'existe pas
                l_rs.Close()
                l_rs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYEUR_INEX", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            l_rs.Close()
            l_rs = Nothing

            ' ACCT_FROM is looked up among the accounts of Entity_Name. The inner joins to
            ' TYPE_CPTE, DEVISE and AGENCE mean an account whose type, currency or agency row is
            ' missing counts as nonexistent.
            l_strSQL.Append("Select TYPE_CPTE.TYPE_TRANSACTION, TYPE_CPTE.CATEGORIE_COMPTE, CPTE.AS_TRANSITION_CPTE from CPTE,TYPE_CPTE,AGENCE,DEVISE where TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE and CPTE.DEVISE=DEVISE.DEVISE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE and VPNAME = '")
            l_strSQL.Append(Entity_Name)
            l_strSQL.Append("' and COMPTE=N'")
            l_strSQL.Append(p_hashVal.Item("ACCT_FROM").ToString.Replace("'", "''"))
            l_strSQL.Append("'")

            Try
                p_oCmd.CommandText = l_strSQL.ToString
                l_rs = p_oCmd.Execute
                l_strSQL.Remove(0, l_strSQL.Length)
            Catch e As Exception
                l_rs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End Try

            If (l_rs.EOF) Then
                'On utilise le même message que le cas d'un compte à créditer inexistant
                'I.10 - IDS_COMPTE_A_DEBIT : Le compte à débiter n'existe pas
                l_rs.Close()
                l_rs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_A_DEBIT", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            Else
                ' TYPE_TRANSACTION must be 2 or 3, CATEGORIE_COMPTE must be 2 and
                ' AS_TRANSITION_CPTE must be non-zero. A null in any of these makes CType throw,
                ' which goes to the outer Catch instead of producing a rejection.
                If (CType(l_rs.Fields("TYPE_TRANSACTION").Value, Integer) <> 2 AndAlso CType(l_rs.Fields("TYPE_TRANSACTION").Value, Integer) <> 3) Then
                    ' le compte trouvé n'est pas utilisable pour cette opération
                    'I.11 - IDS_CPTDB_TYPE : Le compte à débiter n'a pas un type qui autorise les débits
                    l_rs.Close()
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE", "", p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If (CType(l_rs.Fields("CATEGORIE_COMPTE").Value, Integer) <> 2) Then
                    'I.12 - IDS_TYPECPT_INC : Le compte à débiter a un type qui n'est pas une catégorie 2
                    l_rs.Close()
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPECPT_INC", "", p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If (CType(l_rs.Fields("AS_TRANSITION_CPTE").Value, Integer) = 0) Then
                    'Le compte n'est pas un compte d'impayés
                    'IDS_NOT_ACCT_TRANSI : Erreur: le compte n'est pas un compte de transition
                    l_rs.Close()
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NOT_ACCT_TRANSI", "", p_hwdRjFile, "op")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If
            l_rs.Close()
            l_rs = Nothing

            ' Without a beneficiary name, the free payment label is used, cut to 35 characters.
            ' Example: a 50-character label keeps its first 35 characters.
            If String.IsNullOrEmpty(p_hashVal.Item("BENEF_NAME").ToString) Then
                'S'il n'y a pas d'information bénéficiaire à part le libellé libre du paiement déjà controlé et sauvegardé
                If (p_hashVal.Item("BENEF_LABEL").ToString.Length <= 35) Then
                    p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("BENEF_LABEL").ToString
                Else
                    p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("BENEF_LABEL").ToString.Substring(0, 35)
                End If
            End If

            ' If the name is still empty, PAYE is used. A name that differs from PAYE after
            ' trimming must instead be an existing, active beneficiary under the same owner chosen
            ' above.
            l_strVal = p_hashVal.Item("BENEF_NAME").ToString
            If String.IsNullOrEmpty(l_strVal) Then
                p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("PAYE").ToString()
            Else
                If (String.Compare(l_strVal.Trim, p_hashVal.Item("PAYE").ToString()) <> 0) Then
                    ' Vérification si le bénéficiaire existe et contrôle de sa validité (actif ou inactif)
                    l_strSQL.Append("Select BENEF_NON_RESIDENT,VALIDTIERS from BENEF where BENEF_NAME = N'")
                    l_strSQL.Append(l_strVal.Replace("'", "''").Trim)
                    l_strSQL.Append("' and VPNAME = '")
                    If (CP_Type <> 1) Then
                        l_strSQL.Append(CP_Name)
                    Else
                        l_strSQL.Append(Entity_Name)
                    End If
                    l_strSQL.Append("'")

                    Try
                        p_oCmd.CommandText = l_strSQL.ToString
                        l_rs = p_oCmd.Execute
                        l_strSQL.Remove(0, l_strSQL.Length)
                    Catch e As Exception
                        l_rs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "op")
                        p_blnSuccess = False
                        Exit Sub
                    End Try

                    If (l_rs.EOF) Then
                        l_rs.Close()
                        l_rs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_TIERS_INEXISTANT", "", p_hwdRjFile, "op")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        ' A null VALIDTIERS makes CType throw and ends in the outer Catch. Only an
                        ' explicit 0 gives IDS_BENEF_NON_ACTIF.
                        If (CType(l_rs.Fields("VALIDTIERS").Value, Integer) = 0) Then
                            'Bénéficiaire inactif
                            l_rs.Close()
                            l_rs = Nothing
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_NON_ACTIF", "", p_hwdRjFile, "op")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    l_rs.Close()
                    l_rs = Nothing
                End If
            End If

            'I.3 - TableREFERENCE
            'I.3.1 - IDS_REFERENCE_N : Référence non renseigné
            l_intChaineTaille1 = 35 'Long du champs DB REFERENCE
            l_strVal = p_hashVal.Item("REFERENCE").ToString
            If (l_intChaineTaille1 > 0 And String.IsNullOrEmpty(l_strVal)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_N", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If

            'I.3.2 - IDS_REFER_LONGUEUR_MAX : Tronquer la longueur de la chaine de caractère
            If (l_strVal.Length > l_intChaineTaille1) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_RE", l_intChaineTaille1.ToString, p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            '----------------------------------------------------------------------------------------
            'I.4 - TableMONTANT
            'I.4.1 - IDS_MONTANT_DE_ : Le montant de l'opération de débit n'est pas renseigné
            l_intChaineTaille1 = 18 'Long du champs DB Montant
            l_strVal = p_hashVal.Item("AMOUNT").ToString
            If (String.IsNullOrEmpty(l_strVal)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            ' CDbl uses the current culture, and the length limit applies to the rewritten Double
            ' text. In a culture using "." as the decimal sign, "0012.50" becomes "12.5", 4
            ' characters. Text that CDbl cannot read is rejected as an incorrect amount.
            If (Not IsNumeric(l_strVal)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            l_strVal = CDbl(l_strVal).ToString
            'I.4.2 - IDS_MOTANT_LONGUEUR_MAX : Tronquer la longueur de la chaine de caractère
            If (l_strVal.Length > l_intChaineTaille1) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MO", l_intChaineTaille1.ToString, p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            'I.4.3 - IDS_MONTANT_DE_T : Format du montant de l'opération de débit incorrect
            If (Not IsValidAmount(l_strVal)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            '----------------------------------------------------------------------------------------
            'I.5 - TableDEVISE
            'I.5.1 - IDS_DEVISE_NON_ : Devise d'exécution non renseignée
            l_strVal = p_hashVal.Item("CURRENCY_AMOUNT").ToString
            If (String.IsNullOrEmpty(l_strVal)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEVISE_NON_", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            'id.13 - IDS_CODE_DEVISE_ : Erreur : Code devise inconnu
            If (Not IsCurrencyCode(l_strVal)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DEVISE_", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            '----------------------------------------------------------------------------------------
            'I.6 - Table DATE_DEXECUTION
            'I.6.1 - IDS_DATE_DEXECUTION : Date d'exécution non renseignée
            l_strVal = p_hashVal.Item("OP_DATE").ToString
            If (String.IsNullOrEmpty(l_strVal)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_DEXECUTION", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            'I.6.2 - IDS_FORMAT_DATE : Format de date invalide
            'La test critère Valide est fait par la fonction suivante
            If (Not IsValidDate(l_strVal)) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "op")
                p_blnSuccess = False
                Exit Sub
            End If
            '----------------------------------------------------------------------------------------
            'I.7 - TableMOTIFDEREJET
            'I.7.1 - IDS_LONGUEUR_MOT : Tronquer la longueur de la chaine de caractère
            l_intChaineTaille1 = 140 'Long du champs DB LIB_REMISE de la table interm
            If (l_strVal.Length > l_intChaineTaille1) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MOT", l_intChaineTaille1.ToString, p_hwdRjFile, "vdom")
                p_blnSuccess = False
                Exit Sub
            End If
            '----------------------------------------------------------------------------------------
            m_objDateTime = m_objDateTime.AddSeconds(1)
            p_hashVal.Item("DATE_TIME_CREAT") = m_objDateTime.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)

            '----------------------------------------------------------------------------------------

            l_enumKey = p_hashVal.GetEnumerator
            ' Every key except IDTRSVIR, PAYEE_GROUP, NUMTRN, LIB_REMISE and BENEF_LABEL becomes a
            ' column, in hashtable enumeration order. REC_DATE receives the ODBC {fn now()}
            ' function and DATE_TIME_CREAT is already a literal. Every other value goes through
            ' FormatValue with its type from p_hashType, and a key with no type entry throws into
            ' the outer Catch.
            While (l_enumKey.MoveNext)
                If (String.Compare(l_enumKey.Key.ToString, "IDTRSVIR") <> 0) AndAlso (String.Compare(l_enumKey.Key.ToString, "PAYEE_GROUP") <> 0) AndAlso String.Compare(l_enumKey.Key.ToString, "NUMTRN") <> 0 AndAlso (String.Compare(l_enumKey.Key.ToString, "LIB_REMISE") <> 0) AndAlso (String.Compare(l_enumKey.Key.ToString, "BENEF_LABEL") <> 0) Then
                    l_strVal = ""

                    If (l_strSQLFields.Length = 0) Then
                        l_strSQLFields.Append(l_enumKey.Key.ToString)
                    Else
                        l_strSQLFields.Append(",")
                        l_strSQLFields.Append(l_enumKey.Key.ToString)
                    End If
                    If (String.Compare(l_enumKey.Key.ToString, "REC_DATE") = 0) Then
                        l_strVal = "{fn now()}"
                    ElseIf (String.Compare(l_enumKey.Key.ToString, "DATE_TIME_CREAT") = 0) Then
                        l_strVal = l_enumKey.Value.ToString
                    Else
                        l_strVal = l_enumKey.Value.ToString
                        FormatValue(l_strVal, p_hashType.Item(l_enumKey.Key.ToString).ToString)
                    End If

                    If (l_strSQLVals.Length = 0) Then
                        l_strSQLVals.Append(l_strVal.ToString)
                    Else
                        l_strSQLVals.Append(",")
                        l_strSQLVals.Append(l_strVal.ToString)
                    End If
                End If
            End While

            l_strSQL.Append(" INSERT INTO ORDERPAYDATA (")
            l_strSQL.Append(l_strSQLFields.ToString)
            l_strSQL.Append(") VALUES (")
            l_strSQL.Append(l_strSQLVals.ToString)
            l_strSQL.Append(")")

            p_oCmd.CommandText = l_strSQL.ToString
            ' adExecuteNoRecords asks for no recordset. This execute is not wrapped in its own
            ' Try, so a failed insert raises the [3011] COM error instead of a rejection.
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            l_strSQL.Remove(0, l_strSQL.Length)

            ' RANDOM is placed unquoted in the lookup, so a non-numeric value throws into the
            ' outer Catch.
            If (Not m_IsNumericLiteral(p_hashVal.Item("RANDOM").ToString)) Then
                Throw New FormatException("RANDOM")
            End If
            ' The new row is found by its RANDOM value, batch and creation time together. If
            ' nothing matches, reading Fields on the empty recordset throws into the outer Catch,
            ' and if several rows match, the first one is used.
            l_strSQL.Append("select IDTRSVIR from ORDERPAYDATA where RANDOM = ")
            l_strSQL.Append(p_hashVal.Item("RANDOM").ToString)
            l_strSQL.Append(" AND IDBATCH = ")
            l_strSQL.Append(p_lngIdBatch.ToString)
            l_strSQL.Append(" AND DATE_TIME_CREAT = ")
            l_strSQL.Append(p_hashVal.Item("DATE_TIME_CREAT").ToString)

            p_oCmd.CommandText = l_strSQL.ToString
            l_rs = p_oCmd.Execute
            l_strSQL.Remove(0, l_strSQL.Length)


            l_lngIdTRS = l_rs.Fields("IDTRSVIR").Value
            l_rs.Close()
            l_rs = Nothing

            ' The status update takes the new IDTRSVIR with the checked values; OP_DATE is passed
            ' for two parameters.
            m_UpdateStatus(p_oCmd, l_lngIdTRS.ToString, p_hashVal.Item("STATUS").ToString, p_hashVal.Item("ACCT_FROM").ToString,
                    p_hashVal.Item("AMOUNT").ToString, p_hashVal.Item("CURRENCY_AMOUNT").ToString, p_hashVal.Item("OP_DATE").ToString,
                       p_hashVal.Item("BENEF_NAME").ToString, p_hashVal.Item("PAYE").ToString, p_hashVal.Item("OP_DATE").ToString, "op")

            ' CInt throws when NBR_FACTURE is missing or not numeric. The table maps each vx
            ' invoice field name to its op counterpart for m_CtrlII_invoices.
            If (CInt(p_hashVal.Item("NBR_FACTURE")) > 0) Then
                '
                ' CTRL III / II sur les champs rattachés aux factures structurés
                ' Si l'identifiant de l'opération de débit nécessite un rattachement de factures structurées
                '
                Dim l_hashFieldsINVOICE As New Hashtable(5)
                l_hashFieldsINVOICE.Add("vxinvoicelibstructured", "opinvoicelibstructured")
                l_hashFieldsINVOICE.Add("vxinvoicerefstructured", "opinvoicerefstructured")
                l_hashFieldsINVOICE.Add("vxinvoicedatestructured", "opinvoicedatestructured")
                l_hashFieldsINVOICE.Add("vxinvoiceamountstructured", "opinvoiceamountstructured")
                l_hashFieldsINVOICE.Add("vxinvoicebenefrefstructured", "opinvoicebenefrefstructured")
                l_hashFieldsINVOICE.Add("vxinvoicebenefref", "opinvoicebenefref")
                l_hashFieldsINVOICE.Add("vxinvoicexmltype", "opinvoicexmltype")
                l_hashFieldsINVOICE.Add("vxinvoicexmltypeforpayee", "opinvoicexmltypeforpayee")
                l_hashFieldsINVOICE.Add("vxinvoiceaddinfo", "opinvoiceaddinfo")

                ' p_blnSuccess is reset to True before the call, so its value afterwards reflects
                ' only the invoice checks.
                p_blnSuccess = True

                m_CtrlII_invoices(l_hashFieldsINVOICE, p_hashVal, p_oCmd, p_blnSuccess, p_hwdRjFile, p_i, p_lngIdBatch, "op", "", l_lngIdTRS)

                l_hashFieldsINVOICE = Nothing
                If (Not p_blnSuccess) Then
                    Exit Sub
                End If
            End If


            l_enumKey = Nothing
            l_strSQLFields = Nothing
            l_strSQLVals = Nothing
            l_strVal = Nothing
            l_strNonResidentPaye = Nothing
            l_strBenefRIBPaye = Nothing
            l_strBenefCodeBic = Nothing

            p_blnSuccess = True

        Catch ex As Exception
            ' Nothing is passed for command and connection, so FreeDbContext receives only the
            ' recordset. p_oCmd comes from the caller and is not handed over here.
            Dim l_oCmdNull As ADODB.Command = Nothing
            Dim l_oCnxNull As ADODB.Connection = Nothing
            FreeDbContext(l_rs, l_oCmdNull, l_oCnxNull, 0)
            l_strSQLFields = Nothing
            l_strSQLVals = Nothing
            l_strVal = Nothing
            l_strBenefCodeBic = Nothing
            l_strNonResidentPaye = Nothing
            l_strBenefRIBPaye = Nothing
            l_objORDERPAY = Nothing
            l_enumKey = Nothing
            ' Déclenchement de l'exception avec le message Err.Description
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[3011]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3011]" & ex.Message)
            End If
        End Try
    End Sub
#End Region

    ''' ****************************************************************************************************
    ''' <summary>
    ''' Indique si le motif reglement est y.50
    ''' </summary>
    ''' ****************************************************************************************************
    Private Shared Function m_IsNumericLiteral(ByVal p_strVal As String) As Boolean
        ' True only for digits with an optional leading sign and decimal point, parsed with the
        ' invariant culture. "-12.5" passes, while "1,000", " 12", "1e3" and values beyond the
        ' Decimal range fail. Null or empty input returns False before any parsing.
        Dim l_decVal As Decimal
        If (String.IsNullOrEmpty(p_strVal)) Then
            Return False
        End If
        Return Decimal.TryParse(p_strVal, System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.InvariantCulture, l_decVal)
    End Function

    ''' <summary>
    ''' A non-empty bank country decides the result alone: True only for "AE", ignoring case. Only
    ''' when the country is empty are characters 5 and 6 of the BIC, its country code, compared to
    ''' "AE". Example: "ABCDAEXX" gives True, while a BIC shorter than 6 characters gives False.
    ''' </summary>
    Private Function m_IsAeEcoMotif(ByVal p_strBankCountryPaye As String, ByVal p_strCodeBICPaye As String) As Boolean

        Dim l_blnIsAeEcoMotif As Boolean = False

        If Not String.IsNullOrEmpty(p_strBankCountryPaye) Then
            If String.Compare(p_strBankCountryPaye, "AE", True) = 0 Then
                l_blnIsAeEcoMotif = True
            End If
        ElseIf Not String.IsNullOrEmpty(p_strCodeBICPaye) AndAlso p_strCodeBICPaye.Length >= 6 _
               AndAlso String.Compare(p_strCodeBICPaye.Substring(4, 2), "AE", True) = 0 Then
            l_blnIsAeEcoMotif = True
        End If

        Return l_blnIsAeEcoMotif

    End Function

End Class
