' Builds remittances from the pending transfers in the VIR table, with one method for each
' transfer type: VIR_TYPE 1, 2 and 3. Each method asks m_SetTabEnv for a subquery of transfer IDs
' and joins it as TABENV. It runs the first-level query from m_SetFirstRegroupment and, for each
' profile and issuing-bank row returned, reads three per-form settings to choose between grouped
' remittances and one remittance per transfer. The chosen SELECT text goes to a second-level
' method, together with p_iCompteurRemise and the report writer, which are passed by reference and
' shared by every call. Failures go through RaiseComException with a distinct code per transfer
' type.
Imports System.Text
Imports System.IO
Imports COMMONPAY
Imports ADODB

Partial Public Class ImplCONSTITUTE
    Inherits BASE


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   ON PARTIE UN REGROUPEMENT DE VIREMENTS EULER D OU LE NOM DE LA *
    '   REMISE     * 
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Virements Section II

    Private Function m_ProcessRemiseVts(ByRef p_oCmd As ADODB.Command, ByRef p_iCompteurRemise As Integer, ByVal p_lngIdBatch As Long, ByRef p_oRptFile As StreamWriter) As Boolean

        '''For Virements Sans Gestion du Change
        Dim lstrSelect As New StringBuilder("", 1024)
        ' lstrSelect receives the first-level query. lstrSelectSansChange is reused for every
        ' second-level query and is emptied after each call, so each query must start from an
        ' empty builder.
        Dim lstrSelectSansChange As New StringBuilder("", 512)

        ' Declared outside the Try so the Catch block can pass whatever recordset is open to
        ' FreeDbContext.
        Dim lrcdResultset As ADODB.Recordset = Nothing

        Dim lstrUSER As String = ""
        Dim lstrProfil As String
        Dim lstrForm As String
        Dim lstrBanque As String
        ' Holds the per-form separation setting. When it is "YES", grouped transfers are split
        ' into two remittance sets instead of one.
        Dim lstrSeparationVirementsSamePaysDifferentsMonnaies As String = ""
        ' Holds the per-form urgent setting. When it is "YES", urgent transfers (EXECPRIORIT=1)
        ' are taken out of the grouped queries and sent one per remittance.
        Dim strRemiseVtsUnitaireSiUrgent As String = ""

        Try

            ' The result stays False unless the loop over every first-level row completes. An
            ' error reaches the Catch block with the result still False.
            m_ProcessRemiseVts = False

            ' Single quotes are doubled because the name is pasted inside a SQL string literal.
            ' For example, A'B becomes A''B, so the literal reads VPNAME='A''B'.
            Dim lstrEntityName As String = Replace(Entity_Name, "'", "''")

            ' The type code "1" must agree with the VIR.VIR_TYPE=1 filter used in every query
            ' below. The returned text is embedded verbatim as a derived table aliased TABENV and
            ' joined on IDTRSVIR, so it has to be a SELECT that exposes that column.
            lstrUSER = m_SetTabEnv("1", "", p_oCmd, p_lngIdBatch)
            ' The builder is filled by the callee and then executed. The loop below reads
            ' IDPROFIL, PROFORMNAME and BANKEMET from the result, so the query must return those
            ' columns.
            m_SetFirstRegroupment("1", lstrSelect, lstrUSER, p_lngIdBatch)
            p_oCmd.CommandText = lstrSelect.ToString()
            ' If the first-level query returns no rows, the loop body never runs and the method
            ' returns True without calling any grouping method.
            lrcdResultset = p_oCmd.Execute()
            While Not lrcdResultset.EOF
                ' IDPROFIL is appended to the SQL without quotes, so it is expected to be numeric
                ' text.
                lstrProfil = lrcdResultset.Fields("IDPROFIL").Value.ToString()
                ' The trimmed form name is the key for the three setting lookups. It is also
                ' passed to the grouped second-level calls.
                lstrForm = lrcdResultset.Fields("PROFORMNAME").Value.ToString().Trim()
                ' The issuing bank is quote-doubled here because it is later appended inside an
                ' N'...' Unicode literal.
                lstrBanque = Replace(lrcdResultset.Fields("BANKEMET").Value.ToString().Trim(), "'", "''")
                lrcdResultset.Fields("VPNAME").Value.ToString().Trim()

                ' Each lookup falls back to "NO" when the form has no value. Only the exact text
                ' "YES" switches a behaviour on.
                Dim strRemiseVtsUnitaire As String = GetValueProfilEx(Service_Name, Dsn_App, lstrForm, "Vtunitremittance", "NO")
                lstrSeparationVirementsSamePaysDifferentsMonnaies = GetValueProfilEx(Service_Name, Dsn_App, lstrForm, "Vtmetropolitanremittance", "NO")
                strRemiseVtsUnitaireSiUrgent = GetValueProfilEx(Service_Name, Dsn_App, lstrForm, "Vtmakeunitremittanceifurgentpayment", "NO")

                ' String.Compare without options is case-sensitive, so "yes" or "Yes" behaves like
                ' "NO" and the transfers stay grouped.
                If String.Compare(strRemiseVtsUnitaire, "YES") <> 0 Then

                    ' Without separation, a single grouped query covers every transfer of this
                    ' profile, entity, batch and issuing bank.
                    If lstrSeparationVirementsSamePaysDifferentsMonnaies <> "YES" Then
                        ' The CPTE join on ACCT_FROM supplies CODEAGENCE, so a transfer whose
                        ' debit account has no CPTE row is left out of the grouped remittance.
                        lstrSelectSansChange.Append("select VIR.IDTRSVIR,c1.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.FINALITY,VIR.EXECPRIORIT,VIR.IMP_FRAIS from VIR,CPTE c1,(")
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=1 ")
                        ' A batch id of 0 selects transfers not yet attached to any batch. Any
                        ' other value restricts the query to that batch. The same rule is repeated
                        ' in every query in this file.
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.BANKEMET=N'")
                        lstrSelectSansChange.Append(lstrBanque)
                        lstrSelectSansChange.Append("' and c1.COMPTE=VIR.ACCT_FROM AND VIR.IDTRSVIR = TABENV.IDTRSVIR")
                        ' Keeping only EXECPRIORIT=0 here stops urgent transfers from also landing
                        ' in a grouped remittance, because they are handled on their own further
                        ' down.
                        If String.Compare(strRemiseVtsUnitaireSiUrgent, "YES") = 0 Then
                            'Filtrage sur les virements non urgents
                            lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=0")
                        End If

                        ' p_iCompteurRemise is passed by reference, so remittance numbering
                        ' carries on across calls, profiles and transfer types.
                        m_MakeSecondLevelGroupmentVts(p_oCmd, lstrForm, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        ' Emptying the builder is required: the next query is appended to it, and
                        ' leftover text would produce invalid SQL.
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())

                    Else
                        ' The separated variant joins both accounts: c1 and a1 give the debit
                        ' account's agency, and c2 and a2 give the credit account's agency through
                        ' ACCT_TO. A transfer missing either CPTE or AGENCE row matches neither
                        ' half.
                        lstrSelectSansChange.Append("select VIR.IDTRSVIR,c1.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.FINALITY,VIR.EXECPRIORIT,VIR.IMP_FRAIS from VIR,CPTE c1,CPTE c2,AGENCE a1,AGENCE a2,(")
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=1 ")
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.BANKEMET=N'")
                        lstrSelectSansChange.Append(lstrBanque)
                        ' This first half takes a French debit agency whose credit agency is not
                        ' French or whose CURRENCY_AMOUNT is not 'EUR'. For example, FR to DE in
                        ' EUR or FR to FR in USD lands here, while FR to FR in EUR or a non-FR
                        ' debit agency goes to the second half.
                        lstrSelectSansChange.Append("' and (c1.COMPTE=VIR.ACCT_FROM and c1.CODEAGENCE=a1.CODEAGENCE) and (c2.COMPTE=VIR.ACCT_TO and c2.CODEAGENCE=a2.CODEAGENCE) and (a1.CODEPAYS='FR' and (a2.CODEPAYS<>'FR' or  VIR.CURRENCY_AMOUNT<>'EUR')) AND VIR.IDTRSVIR = TABENV.IDTRSVIR")
                        If String.Compare(strRemiseVtsUnitaireSiUrgent, "YES") = 0 Then
                            'Filtrage sur les virements non urgents
                            lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=0")
                        End If

                        ' Each half is handed to its own call, so transfers from the two halves
                        ' are never grouped into the same remittance.
                        m_MakeSecondLevelGroupmentVts(p_oCmd, lstrForm, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())

                        ' Same text as the first half except for the NOT in the country and
                        ' currency condition.
                        lstrSelectSansChange.Append("select VIR.IDTRSVIR,c1.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.FINALITY,VIR.EXECPRIORIT,VIR.IMP_FRAIS from VIR,CPTE c1,CPTE c2,AGENCE a1,AGENCE a2,(")
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=1 ")
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.BANKEMET=N'")
                        lstrSelectSansChange.Append(lstrBanque)
                        ' In SQL, NOT of an unknown comparison is still unknown. When a2.CODEPAYS
                        ' is NULL on an FR-debit EUR transfer, the transfer satisfies neither this
                        ' condition nor the one above.
                        lstrSelectSansChange.Append("' and (c1.COMPTE=VIR.ACCT_FROM and c1.CODEAGENCE=a1.CODEAGENCE) and (c2.COMPTE=VIR.ACCT_TO and c2.CODEAGENCE=a2.CODEAGENCE) and not (a1.CODEPAYS='FR' and (a2.CODEPAYS<>'FR' or  VIR.CURRENCY_AMOUNT<>'EUR')) AND VIR.IDTRSVIR = TABENV.IDTRSVIR ")
                        If String.Compare(strRemiseVtsUnitaireSiUrgent, "YES") = 0 Then
                            'Filtrage sur les virements non urgents
                            lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=0")
                        End If

                        m_MakeSecondLevelGroupmentVts(p_oCmd, lstrForm, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())

                    End If
                    'les virements urgents sont traités unitairement.
                    If String.Compare(strRemiseVtsUnitaireSiUrgent, "YES") = 0 Then
                        ' Runs after the grouped queries for each first-level row, and only when
                        ' the urgent setting is "YES". It has no BANKEMET filter and no CPTE join,
                        ' so it covers urgent transfers of the whole profile.
                        lstrSelectSansChange.Append("select VIR.IDTRSVIR from VIR,(")
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=1 ")
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=1 AND VIR.IDTRSVIR = TABENV.IDTRSVIR")
                        ' The unitary variant receives no form name and only the IDTRSVIR column.
                        m_MakeSecondLevelGroupmentUnitaryVts(p_oCmd, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())
                    End If


                Else
                    'les virements d'urgence et normaux sont traites unitairement.
                    lstrSelectSansChange.Append("select VIR.IDTRSVIR from VIR,(")
                    ' When unit remittance is "YES", the query has no priority or bank filter, so
                    ' every transfer of the profile in scope is sent one per remittance.
                    lstrSelectSansChange.Append(lstrUSER)
                    lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                    lstrSelectSansChange.Append(lstrEntityName)
                    lstrSelectSansChange.Append("' and VIR.VIR_TYPE=1 ")
                    If p_lngIdBatch = 0 Then
                        lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                    Else
                        lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                        lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                    End If
                    lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                    lstrSelectSansChange.Append(lstrProfil)
                    lstrSelectSansChange.Append(" AND VIR.IDTRSVIR = TABENV.IDTRSVIR")
                    ' The unitary method still shares p_iCompteurRemise, so these remittances take
                    ' numbers from the same counter as the grouped ones.
                    m_MakeSecondLevelGroupmentUnitaryVts(p_oCmd, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                    lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())
                End If

                ' Moves to the next profile and bank row. Without this call the loop would not
                ' end.
                lrcdResultset.MoveNext()
            End While

            ' The recordset is closed only on this success path. On error, FreeDbContext receives
            ' it instead.
            lrcdResultset.Close()

            lrcdResultset = Nothing
            lstrSelect = Nothing
            lstrSelectSansChange = Nothing
            ' Success is signalled only after every first-level row has been dispatched.
            m_ProcessRemiseVts = True

        Catch ex As Exception
            lstrSelect = Nothing
            lstrSelectSansChange = Nothing
            ' Releases the first-level recordset held in lrcdResultset, which may still be Nothing
            ' if the failure came before Execute.
            FreeDbContext(lrcdResultset, Nothing, Nothing, 0)
            ' WriteStackTrace is a class member, so only the first error raised while it is False
            ' carries the stack trace. Later errors, from this method or the two others, carry the
            ' message only.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The code 11010 marks failures of this transfer-type-1 method. The stack trace is
                ' wrapped in <!-- --> so it travels inside the message as markup comment text.
                RaiseComException("[11010]" + ex.Message() + "<!--" + ex.StackTrace + "-->")

            Else
                RaiseComException("[11010]" + ex.Message())
            End If
        End Try


    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   ON PARTIE UN REGROUPEMENT DE VIREMENTS EULER D OU LE NOM DE LA *
    '   REMISE     * 
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Virements Section II

    Private Function m_ProcessRemiseVdom(ByRef p_oCmd As ADODB.Command, ByRef p_iCompteurRemise As Integer, ByVal p_lngIdBatch As Long, ByRef p_oRptFile As StreamWriter) As Boolean

        '''For Virements Sans Gestion du Change
        Dim lstrSelect As New StringBuilder("", 1024)
        ' Same builder roles as in m_ProcessRemiseVts: one first-level query, plus one reusable
        ' builder for each second-level query.
        Dim lstrSelectSansChange As New StringBuilder("", 512)
        Dim lrcdResultset As ADODB.Recordset = Nothing

        Dim lstrUSER As String = ""
        Dim lstrProfil As String
        Dim lstrForm As String
        Dim lstrBanque As String
        Dim lstrSeparationVirementsSamePaysDifferentsMonnaies As String = ""
        Dim strRemiseVdomUnitaireSiUrgent As String = ""

        Try

            ' As in the type-1 method, True is set only after the loop finishes.
            m_ProcessRemiseVdom = False

            ' Quote-doubled for the VPNAME='...' literal used in every second-level query.
            Dim lstrEntityName As String = Replace(Entity_Name, "'", "''")

            ' Type code "2" pairs with VIR.VIR_TYPE=2 in every query of this method.
            lstrUSER = m_SetTabEnv("2", "", p_oCmd, p_lngIdBatch)

            ' The first-level query for type 2 is executed as given, and its rows drive the loop
            ' below.
            m_SetFirstRegroupment("2", lstrSelect, lstrUSER, p_lngIdBatch)
            p_oCmd.CommandText = lstrSelect.ToString()
            lrcdResultset = p_oCmd.Execute()
            While Not lrcdResultset.EOF
                lstrProfil = lrcdResultset.Fields("IDPROFIL").Value.ToString()
                lstrForm = lrcdResultset.Fields("PROFORMNAME").Value.ToString().Trim()
                ' BANKEMET is doubled for quotes before use inside N'...'.
                lstrBanque = Replace(lrcdResultset.Fields("BANKEMET").Value.ToString().Trim(), "'", "''")

                ' The settings use the Vd prefix. They are read per form, so two profiles of the
                ' same batch can follow different branches.
                Dim strRemiseVdomUnitaire As String = GetValueProfilEx(Service_Name, Dsn_App, lstrForm, "Vdunitremittance", "NO")
                lstrSeparationVirementsSamePaysDifferentsMonnaies = GetValueProfilEx(Service_Name, Dsn_App, lstrForm, "Vdmetropolitanremittance", "NO")
                strRemiseVdomUnitaireSiUrgent = GetValueProfilEx(Service_Name, Dsn_App, lstrForm, "Vdmakeunitremittanceifurgentpayment", "NO")

                ' Only the exact "YES" sends every transfer to one-per-remittance processing in
                ' the Else branch.
                If String.Compare(strRemiseVdomUnitaire, "YES") <> 0 Then

                    ' This method uses String.Compare for the separation test, so the comparison
                    ' is case-sensitive.
                    If String.Compare(lstrSeparationVirementsSamePaysDifferentsMonnaies, "YES") <> 0 Then
                        ''''on prepare le WHERE

                        lstrSelectSansChange.Append("select VIR.IDTRSVIR,CPTE.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.FINALITY,VIR.EXECPRIORIT,VIR.EXECRTGS,VIR.IMP_FRAIS from VIR,CPTE,(")
                        ' Compared with the type-1 list, this column list adds VIR.EXECRTGS, and
                        ' the query joins CPTE once, on the debit account only.
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=2 ")
                        ' Batch 0 means VIR.IDBATCH IS NULL; otherwise the batch id is appended as
                        ' a number.
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.BANKEMET=N'")
                        lstrSelectSansChange.Append(lstrBanque)
                        lstrSelectSansChange.Append("' and CPTE.COMPTE = VIR.ACCT_FROM AND VIR.IDTRSVIR = TABENV.IDTRSVIR ")
                        ' With the urgent setting on, grouped remittances keep only EXECPRIORIT=0
                        ' rows, leaving EXECPRIORIT=1 to the unitary query below.
                        If String.Compare(strRemiseVdomUnitaireSiUrgent, "YES") = 0 Then
                            'Filtrage sur les virements non urgents
                            lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=0")
                        End If
                        ' The form name is passed on, and the counter advances by reference.
                        m_MakeSecondLevelGroupmentVdom(p_oCmd, lstrForm, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        ' Clears the builder so the separated or unitary query can start from
                        ' scratch.
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())
                    Else
                        ''''on prepare le WHERE 
                        lstrSelectSansChange.Append("select VIR.IDTRSVIR,CPTE.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.FINALITY,VIR.EXECPRIORIT,VIR.EXECRTGS,VIR.IMP_FRAIS from VIR,CPTE,BENEF,AGENCE,(")
                        ' Unlike the type-1 split, the beneficiary side comes from BENEF, matched
                        ' by name to VIR.PAYE, rather than from the credit account's agency.
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV   where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=2 ")
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.BANKEMET=N'")
                        lstrSelectSansChange.Append(lstrBanque)
                        ' This condition and its negation in the next query split the transfers in
                        ' two. Agency country FR with beneficiary bank country FR and an EUR amount
                        ' goes to this first group. Every other combination, for example the same
                        ' transfer in GBP, goes to the second. BENEF is joined on
                        ' BENEF_NAME=VIR.PAYE, so a transfer whose PAYE has no BENEF row matches
                        ' neither query.
                        lstrSelectSansChange.Append("' and CPTE.COMPTE = VIR.ACCT_FROM and BENEF.BENEF_NAME=VIR.PAYE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE and (AGENCE.CODEPAYS='FR' and BENEF.BENEF_BANK_COUNTRY='FR' and VIR.CURRENCY_AMOUNT='EUR') AND VIR.IDTRSVIR = TABENV.IDTRSVIR")
                        If String.Compare(strRemiseVdomUnitaireSiUrgent, "YES") = 0 Then
                            'Filtrage sur les virements non urgents
                            lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=0")
                        End If

                        ' The first half of the split is grouped on its own call, separately from
                        ' the second half.
                        m_MakeSecondLevelGroupmentVdom(p_oCmd, lstrForm, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())
                        ''''on prepare le WHERE 
                        lstrSelectSansChange.Append("select VIR.IDTRSVIR,CPTE.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.FINALITY,VIR.EXECPRIORIT,VIR.EXECRTGS,VIR.IMP_FRAIS from VIR,CPTE,BENEF,AGENCE,(")
                        ' The builder is empty again here, so the second half is built from its
                        ' own SELECT prefix.
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV   where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=2 ")
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.BANKEMET=N'")
                        lstrSelectSansChange.Append(lstrBanque)
                        ' A NULL BENEF_BANK_COUNTRY or CODEPAYS can make both this NOT condition
                        ' and the one above unknown, so such a transfer falls into neither half.
                        lstrSelectSansChange.Append("' and CPTE.COMPTE=VIR.ACCT_FROM and BENEF.BENEF_NAME=VIR.PAYE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE and not (AGENCE.CODEPAYS='FR' and BENEF.BENEF_BANK_COUNTRY='FR' and VIR.CURRENCY_AMOUNT='EUR') AND VIR.IDTRSVIR = TABENV.IDTRSVIR ")

                        If String.Compare(strRemiseVdomUnitaireSiUrgent, "YES") = 0 Then
                            'Filtrage sur les virements non urgents
                            lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=0")
                        End If

                        ' The second half gets its own grouping call, so its transfers never share
                        ' a remittance with the first half.
                        m_MakeSecondLevelGroupmentVdom(p_oCmd, lstrForm, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())

                    End If
                    'les virements urgents sont traités unitairement.
                    If String.Compare(strRemiseVdomUnitaireSiUrgent, "YES") = 0 Then
                        ' This query lists only IDTRSVIR for EXECPRIORIT=1 transfers of the
                        ' profile, with no bank filter.
                        lstrSelectSansChange.Append("select VIR.IDTRSVIR from VIR,(")
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=2 ")
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=1 AND VIR.IDTRSVIR = TABENV.IDTRSVIR ")
                        ' Each urgent type-2 transfer is handed to the unitary grouping method. No
                        ' form name is passed.
                        m_MakeSecondLevelGroupmentUnitaryVdom(p_oCmd, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())
                    End If


                Else
                    'les virements d'urgence et normaux sont traites unitairement.
                    lstrSelectSansChange.Append("select VIR.IDTRSVIR from VIR,(")
                    ' Unit mode: every type-2 transfer of the profile in scope, urgent or not, is
                    ' selected without a bank or priority filter.
                    lstrSelectSansChange.Append(lstrUSER)
                    lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                    lstrSelectSansChange.Append(lstrEntityName)
                    lstrSelectSansChange.Append("' and VIR.VIR_TYPE=2 ")
                    If p_lngIdBatch = 0 Then
                        lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                    Else
                        lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                        lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                    End If
                    lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                    lstrSelectSansChange.Append(lstrProfil)
                    lstrSelectSansChange.Append(" AND VIR.IDTRSVIR = TABENV.IDTRSVIR ")
                    ' The shared counter is passed by reference here too, so numbering stays
                    ' continuous with earlier remittances.
                    m_MakeSecondLevelGroupmentUnitaryVdom(p_oCmd, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                    lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())
                End If

                ' Advances the first-level cursor. The settings are read again for the next form.
                lrcdResultset.MoveNext()
            End While

            ' Closed on success only. The Catch path relies on FreeDbContext instead.
            lrcdResultset.Close()

            lrcdResultset = Nothing
            lstrSelect = Nothing
            lstrSelectSansChange = Nothing
            ' Reached only after every first-level row has been dispatched without an exception.
            m_ProcessRemiseVdom = True

        Catch ex As Exception
            lstrSelect = Nothing
            lstrSelectSansChange = Nothing
            ' Same release path as in the other two methods.
            FreeDbContext(lrcdResultset, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The code 11003 identifies the type-2 method. The stack trace is attached only if
                ' no earlier error has already set WriteStackTrace.
                RaiseComException("[11003]" + ex.Message() + "<!--" + ex.StackTrace + "-->")

            Else
                RaiseComException("[11003]" + ex.Message())
            End If
        End Try


    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   ON PARTIE UN REGROUPEMENT DE VIREMENTS EULER D OU LE NOM DE LA *
    '   REMISE     * 
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Virements Section II

    Private Function m_ProcessRemiseVint(ByRef p_oCmd As ADODB.Command, ByRef p_iCompteurRemise As Integer, ByVal p_lngIdBatch As Long, ByRef p_oRptFile As StreamWriter) As Boolean

        '''For Virements Sans Gestion du Change
        Dim lstrSelect As New StringBuilder("", 1024)
        ' The same reuse rule applies: each second-level query is built in this builder and then
        ' cleared.
        Dim lstrSelectSansChange As New StringBuilder("", 512)

        Dim lrcdResultset As ADODB.Recordset = Nothing

        Dim lstrUSER As String = ""
        Dim lstrProfil As String
        Dim lstrForm As String
        Dim lstrBanque As String
        ' Unlike the other two methods it has no initial value, but it is always assigned before
        ' it is read inside the loop.
        Dim lstrSeparationVirementsSamePaysDifferentsMonnaies As String


        Try

            ' The result stays False until the loop over the first-level rows finishes.
            m_ProcessRemiseVint = False

            Dim lstrEntityName As String = Replace(Entity_Name, "'", "''")

            ' Type code "3" matches the VIR.VIR_TYPE=3 filter in every query below.
            lstrUSER = m_SetTabEnv("3", "", p_oCmd, p_lngIdBatch)

            ' m_SetFirstRegroupment fills lstrSelect for type 3. The rows must provide IDPROFIL,
            ' PROFORMNAME and BANKEMET.
            m_SetFirstRegroupment("3", lstrSelect, lstrUSER, p_lngIdBatch)
            p_oCmd.CommandText = lstrSelect.ToString()
            ' An empty first-level result skips the loop and the method still returns True.
            lrcdResultset = p_oCmd.Execute()

            While Not lrcdResultset.EOF
                lstrProfil = lrcdResultset.Fields("IDPROFIL").Value.ToString()
                lstrForm = lrcdResultset.Fields("PROFORMNAME").Value.ToString().Trim()
                ' The bank value is quote-doubled before being embedded in N'...'.
                lstrBanque = Replace(lrcdResultset.Fields("BANKEMET").Value.ToString().Trim(), "'", "''")

                '''on tient compte du paramétrage par entree RCP
                Dim strRemiseViUnitaire As String = GetValueProfilEx(Service_Name, Dsn_App, lstrForm, "Viunitremittance", "NO")
                ' The settings use the Vi prefix. A missing setting defaults to "NO", which keeps
                ' transfers grouped and unseparated.
                lstrSeparationVirementsSamePaysDifferentsMonnaies = GetValueProfilEx(Service_Name, Dsn_App, lstrForm, "Vimetropolitanremittance", "NO")
                ' Declared inside the loop, so each form's urgent setting is read fresh for that
                ' row.
                Dim strRemiseViUnitaireSiUrgent As String = GetValueProfilEx(Service_Name, Dsn_App, lstrForm, "Vimakeunitremittanceifurgentpayment", "NO")


                ' Any value other than the exact "YES" keeps the grouped path.
                If String.Compare(strRemiseViUnitaire, "YES") <> 0 Then
                    If String.Compare(lstrSeparationVirementsSamePaysDifferentsMonnaies, "YES") <> 0 Then
                        ''''on prepare le WHERE

                        lstrSelectSansChange.Append("select VIR.IDTRSVIR,CPTE.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.EXECPRIORIT,VIR.EXECRTGS,VIR.IMP_FRAIS from VIR,CPTE,(")
                        ' This column list omits VIR.FINALITY, which the type-1 and type-2 queries
                        ' include, and keeps EXECRTGS.
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=3 ")
                        ' Batch 0 selects unbatched transfers. A non-zero value selects that
                        ' batch.
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.BANKEMET=N'")
                        lstrSelectSansChange.Append(lstrBanque)
                        lstrSelectSansChange.Append("' and CPTE.COMPTE = VIR.ACCT_FROM AND VIR.IDTRSVIR = TABENV.IDTRSVIR")

                        ' Urgent transfers are excluded here so they are not also sent by the
                        ' unitary query further down.
                        If String.Compare(strRemiseViUnitaireSiUrgent, "YES") = 0 Then
                            'Filtrage sur les virements non urgents
                            lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=0")
                        End If
                        ' The form name and the shared counter go to the type-3 grouping method.
                        m_MakeSecondLevelGroupmentVint(p_oCmd, lstrForm, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())


                    Else
                        ''''on prepare le WHERE

                        lstrSelectSansChange.Append("select VIR.IDTRSVIR,CPTE.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.EXECPRIORIT,VIR.EXECRTGS,VIR.IMP_FRAIS from VIR,CPTE,BENEF,AGENCE,(")
                        ' The separated variant adds BENEF, matched by name to VIR.PAYE, and
                        ' AGENCE, matched to the debit account's agency.
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=3 ")
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.BANKEMET=N'")
                        lstrSelectSansChange.Append(lstrBanque)
                        ' This condition and its negation in the next query split the transfers in
                        ' two. Agency country FR with a DE beneficiary bank in EUR, or an FR
                        ' beneficiary bank in USD, goes to this first group. An FR beneficiary
                        ' bank in EUR goes to the second, as does every transfer whose agency country
                        ' is not FR. As with the domestic split, a transfer with no matching
                        ' BENEF name or agency row matches neither query.
                        lstrSelectSansChange.Append("' and CPTE.COMPTE=VIR.ACCT_FROM and BENEF.BENEF_NAME=VIR.PAYE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE and (AGENCE.CODEPAYS='FR' and (BENEF.BENEF_BANK_COUNTRY<>'FR' or  VIR.CURRENCY_AMOUNT<>'EUR')) AND VIR.IDTRSVIR = TABENV.IDTRSVIR")

                        If String.Compare(strRemiseViUnitaireSiUrgent, "YES") = 0 Then
                            'Filtrage sur les virements non urgents
                            lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=0")
                        End If
                        ' This first half is grouped separately from the second half, which is
                        ' built next.
                        m_MakeSecondLevelGroupmentVint(p_oCmd, lstrForm, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())

                        ' The builder has just been emptied, so the second query starts from a
                        ' clean SELECT.
                        lstrSelectSansChange.Append("select VIR.IDTRSVIR,CPTE.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.EXECPRIORIT,VIR.EXECRTGS,VIR.IMP_FRAIS from VIR,CPTE,BENEF,AGENCE,(")
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=3 ")
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.BANKEMET=N'")
                        lstrSelectSansChange.Append(lstrBanque)
                        ' Negation of the condition above. A NULL country on a transfer paid in
                        ' EUR leaves both conditions unknown, so that transfer falls in neither
                        ' half.
                        lstrSelectSansChange.Append("' and CPTE.COMPTE=VIR.ACCT_FROM and BENEF.BENEF_NAME=VIR.PAYE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE and not (AGENCE.CODEPAYS='FR' and (BENEF.BENEF_BANK_COUNTRY<>'FR' or  VIR.CURRENCY_AMOUNT<>'EUR')) AND VIR.IDTRSVIR = TABENV.IDTRSVIR")
                        If String.Compare(strRemiseViUnitaireSiUrgent, "YES") = 0 Then
                            'Filtrage sur les virements non urgents
                            lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=0")
                        End If
                        ' The second half is grouped in its own call with the same form and
                        ' counter.
                        m_MakeSecondLevelGroupmentVint(p_oCmd, lstrForm, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())
                    End If
                    'les virements urgents sont traités unitairement.
                    If String.Compare(strRemiseViUnitaireSiUrgent, "YES") = 0 Then
                        ' Built only when the urgent setting is "YES". It selects the profile's
                        ' EXECPRIORIT=1 transfers without a bank filter.
                        lstrSelectSansChange.Append("select VIR.IDTRSVIR from VIR,(")
                        lstrSelectSansChange.Append(lstrUSER)
                        lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                        lstrSelectSansChange.Append(lstrEntityName)
                        lstrSelectSansChange.Append("' and VIR.VIR_TYPE=3 ")
                        If p_lngIdBatch = 0 Then
                            lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                        Else
                            lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                            lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                        End If
                        lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                        lstrSelectSansChange.Append(lstrProfil)
                        lstrSelectSansChange.Append(" and VIR.EXECPRIORIT=1 AND VIR.IDTRSVIR = TABENV.IDTRSVIR")
                        ' Each urgent type-3 transfer goes to the unitary method, which shares the
                        ' remittance counter.
                        m_MakeSecondLevelGroupmentUnitaryVint(p_oCmd, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                        lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())
                    End If


                Else
                    'les virements d'urgence et normaux sont traites unitairement.
                    lstrSelectSansChange.Append("select VIR.IDTRSVIR from VIR,(")
                    ' Unit mode for type 3: no bank, priority or account join, only entity, type,
                    ' batch and profile.
                    lstrSelectSansChange.Append(lstrUSER)
                    lstrSelectSansChange.Append(") TABENV  where VIR.VPNAME='")
                    lstrSelectSansChange.Append(lstrEntityName)
                    lstrSelectSansChange.Append("' and VIR.VIR_TYPE=3 ")
                    If p_lngIdBatch = 0 Then
                        lstrSelectSansChange.Append(" and VIR.IDBATCH IS NULL ")
                    Else
                        lstrSelectSansChange.Append(" and VIR.IDBATCH = ")
                        lstrSelectSansChange.Append(p_lngIdBatch.ToString())
                    End If
                    lstrSelectSansChange.Append(" and VIR.IDPROFIL=")
                    lstrSelectSansChange.Append(lstrProfil)
                    lstrSelectSansChange.Append(" AND VIR.IDTRSVIR = TABENV.IDTRSVIR")
                    ' Every selected transfer goes through the unitary type-3 method.
                    m_MakeSecondLevelGroupmentUnitaryVint(p_oCmd, lstrSelectSansChange.ToString(), p_iCompteurRemise, p_oRptFile)
                    lstrSelectSansChange.Remove(0, lstrSelectSansChange.Length())
                End If


                ' Moves to the next profile and bank row of the first-level result.
                lrcdResultset.MoveNext()
            End While

            ' The first-level recordset is closed before the references are dropped.
            lrcdResultset.Close()


            lrcdResultset = Nothing
            lstrSelect = Nothing
            lstrSelectSansChange = Nothing
            ' True is returned only when no exception occurred during the loop.
            m_ProcessRemiseVint = True

        Catch ex As Exception
            lstrSelect = Nothing
            lstrSelectSansChange = Nothing
            ' Releases any open first-level recordset before the error is raised.
            FreeDbContext(lrcdResultset, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The code 11005 marks type-3 failures. Only the first raised error carries the
                ' stack trace, because WriteStackTrace is set here.
                RaiseComException("[11005]" + ex.Message() + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[11005]" + ex.Message())
            End If
        End Try


    End Function


End Class
