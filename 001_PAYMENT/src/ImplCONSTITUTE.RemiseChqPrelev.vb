' Groups pending rows of the VIR table into remittances and moves remittances forward before
' sending, using ADODB commands built as SQL text. m_ProcessRemiseChq and m_ProcessRemisePrelev
' both start from m_SetTabEnv, whose clause becomes the derived table TABENV limiting the
' candidate VIR rows. Both also call m_SetFirstRegroupment, whose query lists the profiles
' (IDPROFIL, PROFORMNAME, BANKEMET) that are then walked one at a time. For VIR_TYPE 5 the
' grouping is done here from profile settings, writing IDREMISE and STATUS 6 per row; for VIR_TYPE
' 6 the per-profile query is handed to m_MakeSecondLevelGroupmentPrelev. RunPreActionCplmnt runs
' on its own connection and transaction, promoting remittances of a batch to status 9 once
' m_LastCtrlBeforeSend accepts them, and all three report failures through RaiseComException while
' sharing the WriteStackTrace flag.
Imports ADODB
Imports System.Text
Imports System.IO

Partial Public Class ImplCONSTITUTE
    Inherits BASE

#Region "Constitution remise via htuck"

    ''' <summary>
    ''' Groups VIR_TYPE 5 rows profile by profile into remittances through the caller's command
    ''' p_oCmd, adding one to p_iCompteurRemise for each remittance opened, so the caller's count
    ''' grows across calls. A p_lngIdBatch of 0 selects rows whose IDBATCH is NULL; any other value
    ''' selects that batch. True is set only after every profile is processed; on an exception the
    ''' recordsets are released and RaiseComException is called with code [11007].
    ''' </summary>
    Private Function m_ProcessRemiseChq(ByRef p_oCmd As ADODB.Command, ByRef p_iCompteurRemise As Integer, ByVal p_lngIdBatch As Long, ByRef p_oRptFile As StreamWriter) As Boolean
        ' Holds the profile query filled by m_SetFirstRegroupment; the other builders are reused
        ' across profiles and rows and emptied with Remove after each use.
        Dim l_oSQLCmd As New StringBuilder("", 1024)
        Dim l_oCmdSel As New StringBuilder("", 512)
        Dim l_oCmdGroup As New StringBuilder("", 512)
        Dim l_oCmdUpd As New StringBuilder("", 2048)
        Dim l_ProfilRst As ADODB.Recordset = Nothing
        Dim l_GrpRst As ADODB.Recordset = Nothing
        Dim l_lIdProfil, l_strProfil, l_strBank As String
        Dim l_strClause As String = ""
        ' Profile settings read once per profile; a setting takes part in grouping only when it
        ' equals "YES" exactly, since String.Compare is used here in its case-sensitive form.
        Dim l_strRegUnitRemise, l_strSameAgencyOfDebitedAcct, l_strSameApplicant, l_strSamePayor, l_strSameDebitedAcct, _
            l_strSameValueDate, l_strSameExecutionDate, l_strSameCurrency, l_strSameFinality As String
        ' Key values of the remittance currently open, compared with the l_strCur values of each
        ' new row to detect a key change.
        Dim l_strTransactionId, l_strAgence, l_strDonneurOrdre, l_strPayeur, l_strDebitedAcct, _
                    l_strValueDate, l_strExecDate, l_strAmount, l_strFinality As String
        ' Key values of the row just read; a disabled key is forced to "" (or "0" for finality) on
        ' both sides so it can never count as a change.
        Dim l_strCurAgence, l_strCurDonneurOrdre, l_strCurPayeur, l_strCurDebitedAcct, _
                    l_strCurValueDate, l_strCurExecDate, l_strCurAmount, l_strCurFinality As String
        ' Set True for each profile so its first row read opens a remittance. After that, only a key
        ' change sets it back to True.
        Dim l_bFirst As Boolean = True
        ' Id of the open remittance; every UPDATE below writes it into IDREMISE until
        ' m_GetRemiseID is called again.
        Dim strIdRemise As String = ""

        m_ProcessRemiseChq = False

        Try

            '***********************************************
            'recuperation des dates min et maxi de la table 
            'envoie vers fiusage
            '***********************************************
            l_strClause = m_SetTabEnv("5", "", p_oCmd, p_lngIdBatch)
            ' l_strClause is also reused below as the derived table TABENV in every per-profile
            ' row query.
            m_SetFirstRegroupment("5", l_oSQLCmd, l_strClause, p_lngIdBatch)

            p_oCmd.CommandText = l_oSQLCmd.ToString
            l_ProfilRst = p_oCmd.Execute

            ' One iteration per profile row; each profile gets its own grouping settings and its
            ' own row query.
            Do While l_ProfilRst.EOF = False

                l_lIdProfil = l_ProfilRst.Fields("IDPROFIL").Value.ToString
                l_strProfil = l_ProfilRst.Fields("PROFORMNAME").Value.ToString.Trim
                l_strBank = l_ProfilRst.Fields("BANKEMET").Value.ToString.Trim
                ' Each setting is read by name for this profile's PROFORMNAME, with "NO" passed as
                ' the default argument.
                l_strRegUnitRemise = GetValueProfilEx(Service_Name, Dsn_App, l_strProfil, "chqunitremittance", "NO")
                l_strSameAgencyOfDebitedAcct = GetValueProfilEx(Service_Name, Dsn_App, l_strProfil, "chqsameagencyfordebitedaccount", "NO")
                l_strSameApplicant = GetValueProfilEx(Service_Name, Dsn_App, l_strProfil, "chqsameapplicant", "NO")
                l_strSamePayor = GetValueProfilEx(Service_Name, Dsn_App, l_strProfil, "chqsamepayor", "NO")
                l_strSameDebitedAcct = GetValueProfilEx(Service_Name, Dsn_App, l_strProfil, "chqsamedebitedaccount", "NO")
                l_strSameValueDate = GetValueProfilEx(Service_Name, Dsn_App, l_strProfil, "chqsamevaluedate", "NO")
                l_strSameExecutionDate = GetValueProfilEx(Service_Name, Dsn_App, l_strProfil, "chqsameexecutiondate", "NO")
                l_strSameCurrency = GetValueProfilEx(Service_Name, Dsn_App, l_strProfil, "chqsamecurrency", "NO")
                l_strSameFinality = GetValueProfilEx(Service_Name, Dsn_App, l_strProfil, "chqsamefinality", "NO")

                ' Anything other than exactly "YES" for chqunitremittance takes the grouping path;
                ' "YES" takes the Else branch, which opens one remittance per row.
                If String.Compare(l_strRegUnitRemise, "YES") <> 0 Then

                    ' Previous-key values are reset for each profile so keys left from the last
                    ' profile cannot suppress the first remittance here; l_strFinality starts at
                    ' "0" to match the value used when finality is not grouped.
                    l_strAgence = ""
                    l_strDonneurOrdre = ""
                    l_strPayeur = ""
                    l_strDebitedAcct = ""
                    l_strValueDate = ""
                    l_strExecDate = ""
                    l_strAmount = ""
                    l_strFinality = "0"
                    l_bFirst = True

                    ' Rows of this profile, bank and VIR_TYPE 5 within TABENV, joined to CPTE on
                    ' the debited account to obtain CODEAGENCE for the agency key.
                    l_oCmdSel.Append("select VIR.IDTRSVIR,CPTE.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.FINALITY")
                    l_oCmdSel.Append(" from VIR,CPTE,(")
                    l_oCmdSel.Append(l_strClause)
                    l_oCmdSel.Append(") TABENV  where VIR.VPNAME='")
                    ' Quotes are doubled in every text value spliced into the SQL so the literal
                    ' stays closed; numeric ids are appended as they are.
                    l_oCmdSel.Append(Entity_Name.Replace("'", "''"))
                    l_oCmdSel.Append("' and VIR.VIR_TYPE=5 ")
                    ' Batch 0 stands for rows not yet attached to a batch.
                    If p_lngIdBatch = 0 Then
                        l_oCmdSel.Append(" and VIR.IDBATCH IS NULL ")
                    Else
                        l_oCmdSel.Append(" and VIR.IDBATCH = ")
                        l_oCmdSel.Append(p_lngIdBatch.ToString)
                    End If
                    l_oCmdSel.Append(" and VIR.IDPROFIL=")
                    l_oCmdSel.Append(l_lIdProfil)
                    l_oCmdSel.Append(" and CPTE.COMPTE=VIR.ACCT_FROM and VIR.BANKEMET=N'")
                    l_oCmdSel.Append(l_strBank.Replace("'", "''"))
                    l_oCmdSel.Append("' AND VIR.IDTRSVIR = TABENV.IDTRSVIR")

                    ' The ORDER BY list is built from the enabled keys in a fixed order, with a
                    ' comma added only when something already precedes the column.
                    If String.Compare(l_strSameAgencyOfDebitedAcct, "YES") = 0 Then
                        l_oCmdGroup.Append("CPTE.CODEAGENCE")
                    End If

                    If String.Compare(l_strSameApplicant, "YES") = 0 Then
                        If l_oCmdGroup.Length > 0 Then
                            l_oCmdGroup.Append(",")
                        End If
                        l_oCmdGroup.Append("VIR.DONORDRE")
                    End If

                    If String.Compare(l_strSamePayor, "YES") = 0 Then
                        If l_oCmdGroup.Length > 0 Then
                            l_oCmdGroup.Append(",")
                        End If
                        l_oCmdGroup.Append("VIR.PAYEUR")
                    End If

                    If String.Compare(l_strSameDebitedAcct, "YES") = 0 Then
                        If l_oCmdGroup.Length > 0 Then
                            l_oCmdGroup.Append(",")
                        End If
                        l_oCmdGroup.Append("VIR.ACCT_FROM")
                    End If

                    If String.Compare(l_strSameExecutionDate, "YES") = 0 Then
                        If l_oCmdGroup.Length > 0 Then
                            l_oCmdGroup.Append(",")
                        End If
                        l_oCmdGroup.Append("VIR.OP_DATE")
                    End If

                    If String.Compare(l_strSameValueDate, "YES") = 0 Then
                        If l_oCmdGroup.Length > 0 Then
                            l_oCmdGroup.Append(",")
                        End If
                        l_oCmdGroup.Append("VIR.VAL_DATE")
                    End If

                    If String.Compare(l_strSameCurrency, "YES") = 0 Then
                        If l_oCmdGroup.Length > 0 Then
                            l_oCmdGroup.Append(",")
                        End If
                        l_oCmdGroup.Append("VIR.CURRENCY_AMOUNT")
                    End If

                    If String.Compare(l_strSameFinality, "YES") = 0 Then
                        If l_oCmdGroup.Length > 0 Then
                            l_oCmdGroup.Append(",")
                        End If
                        l_oCmdGroup.Append("VIR.FINALITY")
                    End If

                    ' Sorting on the enabled keys is what makes the grouping work, because the
                    ' loop below only compares each row with the previous one, so rows sharing
                    ' keys must be adjacent. With no enabled key there is no ORDER BY, no key ever
                    ' differs, and the profile yields a single remittance if it has rows.
                    If l_oCmdGroup.Length <> 0 Then
                        l_oCmdSel.Append(" order by ")
                        l_oCmdSel.Append(l_oCmdGroup.ToString)
                        ' Emptied here because the builder is shared by all profiles; leaving it
                        ' would carry this profile's keys into the next ORDER BY.
                        l_oCmdGroup.Remove(0, l_oCmdGroup.Length)
                    End If
                    p_oCmd.CommandText = l_oCmdSel.ToString
                    ' The SQL text is taken with ToString before the builder is emptied, so
                    ' clearing it does not affect the pending command and the next profile starts
                    ' from an empty builder.
                    l_oCmdSel.Remove(0, l_oCmdSel.Length)

                    l_GrpRst = p_oCmd.Execute
                    ' Each row is read, compared with the open remittance's keys, attached to a
                    ' remittance, updated and reported before the next row is handled.
                    Do While l_GrpRst.EOF = False

                        l_strTransactionId = l_GrpRst.Fields("IDTRSVIR").Value.ToString

                        ' For each enabled key the row's value is taken, trimmed for text columns
                        ' while dates and amount are kept as returned; a disabled key sets both
                        ' the current and the previous value to "".
                        If String.Compare(l_strSameAgencyOfDebitedAcct, "YES") = 0 Then
                            If l_GrpRst.Fields("CODEAGENCE").Value Is Nothing Then
                                l_strCurAgence = ""
                            Else
                                l_strCurAgence = l_GrpRst.Fields("CODEAGENCE").Value.ToString.Trim
                            End If
                        Else
                            l_strCurAgence = ""
                            l_strAgence = ""
                        End If

                        If String.Compare(l_strSameApplicant, "YES") = 0 Then
                            If l_GrpRst.Fields("DONORDRE").Value Is Nothing Then
                                l_strCurDonneurOrdre = ""
                            Else
                                l_strCurDonneurOrdre = l_GrpRst.Fields("DONORDRE").Value.ToString.Trim
                            End If
                        Else
                            l_strCurDonneurOrdre = ""
                            l_strDonneurOrdre = ""
                        End If

                        If String.Compare(l_strSamePayor, "YES") = 0 Then
                            If l_GrpRst.Fields("PAYEUR").Value Is Nothing Then
                                l_strCurPayeur = ""
                            Else
                                l_strCurPayeur = l_GrpRst.Fields("PAYEUR").Value.ToString.Trim
                            End If
                        Else
                            l_strCurPayeur = ""
                            l_strPayeur = ""
                        End If

                        If String.Compare(l_strSameDebitedAcct, "YES") = 0 Then
                            If l_GrpRst.Fields("ACCT_FROM").Value Is Nothing Then
                                l_strCurDebitedAcct = ""
                            Else
                                l_strCurDebitedAcct = l_GrpRst.Fields("ACCT_FROM").Value.ToString.Trim
                            End If
                        Else
                            l_strCurDebitedAcct = ""
                            l_strDebitedAcct = ""
                        End If

                        If String.Compare(l_strSameValueDate, "YES") = 0 Then
                            If l_GrpRst.Fields("VAL_DATE").Value Is Nothing Then
                                l_strCurValueDate = ""
                            Else
                                l_strCurValueDate = l_GrpRst.Fields("VAL_DATE").Value.ToString
                            End If
                        Else
                            l_strCurValueDate = ""
                            l_strValueDate = ""
                        End If

                        If String.Compare(l_strSameExecutionDate, "YES") = 0 Then
                            If l_GrpRst.Fields("OP_DATE").Value Is Nothing Then
                                l_strCurExecDate = ""
                            Else
                                l_strCurExecDate = l_GrpRst.Fields("OP_DATE").Value.ToString
                            End If
                        Else
                            l_strCurExecDate = ""
                            l_strExecDate = ""
                        End If

                        If String.Compare(l_strSameCurrency, "YES") = 0 Then
                            If l_GrpRst.Fields("CURRENCY_AMOUNT").Value Is Nothing Then
                                l_strCurAmount = ""
                            Else
                                l_strCurAmount = l_GrpRst.Fields("CURRENCY_AMOUNT").Value.ToString
                            End If
                        Else
                            l_strCurAmount = ""
                            l_strAmount = ""
                        End If

                        If String.Compare(l_strSameFinality, "YES") = 0 Then
                            ' Finality also tests DBNull; a non-null value goes through CInt, so a
                            ' stored 2 compares as the text "2".
                            If l_GrpRst.Fields("FINALITY").Value Is Nothing OrElse IsDBNull(l_GrpRst.Fields("FINALITY").Value) Then
                                l_strCurFinality = ""
                            Else
                                l_strCurFinality = CInt(l_GrpRst.Fields("FINALITY").Value).ToString
                            End If
                        Else
                            ' "0" rather than "" for a disabled finality, matching the reset value
                            ' at profile start, so it never signals a change.
                            l_strCurFinality = "0"
                            l_strFinality = "0"
                        End If

                        ' Any difference in an enabled key opens a new remittance. Example with
                        ' only chqsamepayor enabled and payors A, A, B in sort order: row 1 opens
                        ' a remittance because l_bFirst starts True, row 2 matches and joins it,
                        ' and row 3 differs and opens a second one, so p_iCompteurRemise rises by
                        ' 2.
                        If ((l_strCurAgence <> l_strAgence) Or _
                              (l_strCurDonneurOrdre <> l_strDonneurOrdre) Or _
                              (l_strCurPayeur <> l_strPayeur) Or _
                              (l_strCurDebitedAcct <> l_strDebitedAcct) Or _
                              (l_strCurValueDate <> l_strValueDate) Or _
                              (l_strCurExecDate <> l_strExecDate) Or _
                              (l_strCurAmount <> l_strAmount) Or _
                              (l_strCurFinality <> l_strFinality)) Then
                            l_bFirst = True
                        End If

                        ' Moving on before the remittance step is harmless because every value
                        ' needed below was already copied into strings.
                        l_GrpRst.MoveNext()

                        ' On a new remittance its id is fetched, the current row's keys become the
                        ' reference for the following rows, and the counter is increased.
                        If l_bFirst Then
                            '*****************************************
                            'Creation de la remise
                            '*****************************************
                            m_GetRemiseID(p_oCmd, strIdRemise, "5", "2", "", "", "")

                            ' Cleared so following rows with identical keys join this remittance
                            ' instead of opening more.
                            l_bFirst = False
                            l_strAgence = l_strCurAgence
                            l_strDonneurOrdre = l_strCurDonneurOrdre
                            l_strPayeur = l_strCurPayeur
                            l_strDebitedAcct = l_strCurDebitedAcct
                            l_strValueDate = l_strCurValueDate
                            l_strExecDate = l_strCurExecDate
                            l_strAmount = l_strCurAmount
                            l_strFinality = l_strCurFinality
                            p_iCompteurRemise = p_iCompteurRemise + 1
                        End If

                        '*****************************************
                        'update des enregistrements de VIR 
                        '*****************************************
                        l_oCmdUpd.Append("update VIR set STATUS=6,STATUS_DATE={fn now()},IDREMISE=")
                        ' strIdRemise is the id of the remittance opened for this row or for an
                        ' earlier row with the same keys; the row itself is matched by IDTRSVIR
                        ' within the entity and VIR_TYPE 5.
                        l_oCmdUpd.Append(strIdRemise)
                        l_oCmdUpd.Append(",STATUS_VUNAME='")
                        l_oCmdUpd.Append(User_Name.Replace("'", "''"))
                        l_oCmdUpd.Append("',STATUS_FULLVUNAME=N'")
                        l_oCmdUpd.Append(FullUser_Name.Replace("'", "''"))
                        l_oCmdUpd.Append("' where VPNAME='")
                        l_oCmdUpd.Append(Entity_Name.Replace("'", "''"))
                        l_oCmdUpd.Append("' and VIR_TYPE=5 and IDTRSVIR=")
                        l_oCmdUpd.Append(l_strTransactionId)
                        ' The text is copied into CommandText before the builder is emptied for
                        ' the next row.
                        p_oCmd.CommandText = l_oCmdUpd.ToString
                        l_oCmdUpd.Remove(0, l_oCmdUpd.Length)
                        p_oCmd.Execute()

                        ' Called after the UPDATE, once per row, with the same status "6", the
                        ' user names and the "STATUS_VIR" table name.
                        UpdateTableStatus(p_oCmd, l_strTransactionId, "6", User_Name, FullUser_Name, "", "", "", "", "", "STATUS_VIR", "")
                        ' Adds this row to the report written to p_oRptFile under "chq".
                        m_DisplayListe("chq", p_oCmd, l_strTransactionId, p_oRptFile)

                    Loop 'Loop Regroupement
                    ' Set to Nothing after closing, so the Catch passes Nothing for it rather than
                    ' a closed recordset.
                    l_GrpRst.Close()
                    l_GrpRst = Nothing
                Else
                    ' Unit remittance path: only IDTRSVIR is selected because no keys are
                    ' compared.
                    l_oCmdSel.Append("select VIR.IDTRSVIR")
                    l_oCmdSel.Append(" from VIR,(")
                    l_oCmdSel.Append(l_strClause)
                    l_oCmdSel.Append(") TABENV  where VIR.VPNAME='")
                    l_oCmdSel.Append(Entity_Name.Replace("'", "''"))
                    l_oCmdSel.Append("' and VIR.VIR_TYPE=5 ")
                    If p_lngIdBatch = 0 Then
                        l_oCmdSel.Append(" and VIR.IDBATCH IS NULL ")
                    Else
                        l_oCmdSel.Append(" and VIR.IDBATCH = ")
                        l_oCmdSel.Append(p_lngIdBatch.ToString)
                    End If
                    l_oCmdSel.Append(" and VIR.IDPROFIL=")
                    l_oCmdSel.Append(l_lIdProfil)
                    l_oCmdSel.Append(" AND VIR.IDTRSVIR = TABENV.IDTRSVIR")

                    p_oCmd.CommandText = l_oCmdSel.ToString
                    l_oCmdSel.Remove(0, l_oCmdSel.Length)

                    l_GrpRst = p_oCmd.Execute
                    ' Each row gets its own remittance, because m_GetRemiseID is called and the
                    ' counter increased before the UPDATE; three rows give three remittances and
                    ' add 3 to p_iCompteurRemise.
                    Do While l_GrpRst.EOF = False

                        l_strTransactionId = l_GrpRst.Fields("IDTRSVIR").Value.ToString
                        '*****************************************
                        'Creation de la remise
                        '*****************************************
                        m_GetRemiseID(p_oCmd, strIdRemise, "5", "2", "", "", "")
                        p_iCompteurRemise = p_iCompteurRemise + 1

                        '*****************************************
                        'update des enregistrements de VIR 
                        '*****************************************
                        l_oCmdUpd.Append("update VIR set STATUS=6,STATUS_DATE={fn now()},IDREMISE=")
                        l_oCmdUpd.Append(strIdRemise)
                        l_oCmdUpd.Append(",STATUS_VUNAME='")
                        l_oCmdUpd.Append(User_Name.Replace("'", "''"))
                        l_oCmdUpd.Append("',STATUS_FULLVUNAME=N'")
                        l_oCmdUpd.Append(FullUser_Name.Replace("'", "''"))
                        l_oCmdUpd.Append("' where VPNAME='")
                        l_oCmdUpd.Append(Entity_Name.Replace("'", "''"))
                        l_oCmdUpd.Append("' and VIR_TYPE=5 and IDTRSVIR=")
                        l_oCmdUpd.Append(l_strTransactionId)
                        p_oCmd.CommandText = l_oCmdUpd.ToString
                        l_oCmdUpd.Remove(0, l_oCmdUpd.Length)
                        p_oCmd.Execute()

                        UpdateTableStatus(p_oCmd, l_strTransactionId, "6", User_Name, FullUser_Name, "", "", "", "", "", "STATUS_VIR", "")
                        m_DisplayListe("chq", p_oCmd, l_strTransactionId, p_oRptFile)

                        ' Here MoveNext comes after all work on the row, unlike the grouping loop;
                        ' either order works because only the copied id is used.
                        l_GrpRst.MoveNext()
                    Loop 'Loop Regroupement
                    l_GrpRst.Close()
                    l_GrpRst = Nothing
                End If
                ' Advances to the next profile; the builders were emptied during this iteration,
                ' so the next one starts clean.
                l_ProfilRst.MoveNext()
            Loop 'Profil
            l_ProfilRst.Close()
            l_ProfilRst = Nothing

            ' Set only after every profile loop has finished without an exception.
            m_ProcessRemiseChq = True

            l_oSQLCmd = Nothing
            l_oCmdSel = Nothing
            l_oCmdUpd = Nothing
            l_oCmdGroup = Nothing
        Catch ex As Exception

            l_oSQLCmd = Nothing
            l_oCmdSel = Nothing
            l_oCmdUpd = Nothing
            l_oCmdGroup = Nothing
            ' Releases whichever recordsets were still assigned when the exception occurred; on
            ' the normal path both are set to Nothing after closing.
            FreeDbContext(l_ProfilRst, Nothing, Nothing, 0)
            FreeDbContext(l_GrpRst, Nothing, Nothing, 0)
            ' While WriteStackTrace is False, the stack trace is appended inside an HTML comment
            ' and the flag is set, so following errors carry only the code and message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException(String.Concat("[11007]", ex.Message, "<!--", ex.StackTrace, "-->"))
            Else
                RaiseComException(String.Concat("[11007]", ex.Message))
            End If
        End Try
    End Function

    ''' <summary>
    ''' Handles VIR_TYPE 6 rows: for each profile it builds the row query and passes the SQL text to
    ''' m_MakeSecondLevelGroupmentPrelev together with the profile name, the remittance counter and
    ''' the report writer. It uses the same batch convention as m_ProcessRemiseChq, where 0 means
    ''' IDBATCH IS NULL. True is set once all profiles are handled, and errors are raised with code
    ''' [11008].
    ''' </summary>
    Private Function m_ProcessRemisePrelev(ByRef p_oCmd As ADODB.Command, ByRef p_iCompteurRemise As Integer, ByVal p_lngIdBatch As Long, ByRef p_oRptFile As StreamWriter) As Boolean
        Dim l_oSQLCmd As New StringBuilder("", 1024)
        Dim l_oCmdSel As New StringBuilder("", 512)
        Dim l_ProfilRst As ADODB.Recordset = Nothing
        Dim l_lIdProfil, l_strProfil, l_strBank As String
        Dim l_strClause As String = ""
        Dim l_strUseSequence As String

        m_ProcessRemisePrelev = False

        Try
            '***********************************************
            'recuperation des dates min et maxi de la table 
            'envoie vers fiusage
            '***********************************************
            l_strClause = m_SetTabEnv("6", "", p_oCmd, p_lngIdBatch)
            ' As in m_ProcessRemiseChq, the clause from m_SetTabEnv becomes TABENV in each
            ' per-profile query and is also passed when building the profile list.
            m_SetFirstRegroupment("6", l_oSQLCmd, l_strClause, p_lngIdBatch)

            p_oCmd.CommandText = l_oSQLCmd.ToString
            l_ProfilRst = p_oCmd.Execute


            Do While l_ProfilRst.EOF = False

                l_lIdProfil = l_ProfilRst.Fields("IDPROFIL").Value.ToString
                l_strProfil = l_ProfilRst.Fields("PROFORMNAME").Value.ToString.Trim
                l_strBank = l_ProfilRst.Fields("BANKEMET").Value.ToString.Trim
                ' Unlike the chq settings, prusesequence is read with "YES" as the default
                ' argument; only an exact "YES" adds the SEQ column.
                l_strUseSequence = GetValueProfilEx(Service_Name, Dsn_App, l_strProfil, "prusesequence", "YES")

                ' No ORDER BY is added here; the query is only passed on as text.
                l_oCmdSel.Append(
                    "select VIR.IDTRSVIR,VIR.DONORDRE,VIR.VIR_MODE,VIR.PRESENTATION_AGENCE,VIR.PAYE,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.MOTIF,VIR.FINALITY,VIR.CURRENCY_AMOUNT")
                ' SEQ is 0 for rows without IDMANDAT and otherwise the value of GroupPrelevByRank
                ' for the row; Dsn_FiType 2 calls the function without the dbo. schema prefix, and
                ' any other type calls it with that prefix.
                If String.Compare(l_strUseSequence, "YES") = 0 Then
                    If Dsn_FiType = 2 Then
                        l_oCmdSel.Append(",CASE WHEN IDMANDAT IS NULL THEN 0 ELSE GroupPrelevByRank(VIR.IDTRSVIR) END AS SEQ")
                    Else
                        l_oCmdSel.Append(",CASE WHEN IDMANDAT IS NULL THEN 0 ELSE dbo.GroupPrelevByRank(VIR.IDTRSVIR) END AS SEQ")
                    End If
                End If
                l_oCmdSel.Append(" from VIR,CPTE,(")
                l_oCmdSel.Append(l_strClause)
                l_oCmdSel.Append(") TABENV  where VIR.VPNAME='")
                l_oCmdSel.Append(Entity_Name.Replace("'", "''"))
                l_oCmdSel.Append("' and VIR.VIR_TYPE=6 ")
                If p_lngIdBatch = 0 Then
                    l_oCmdSel.Append(" and VIR.IDBATCH IS NULL ")
                Else
                    l_oCmdSel.Append(" and VIR.IDBATCH = ")
                    l_oCmdSel.Append(p_lngIdBatch.ToString)
                End If
                l_oCmdSel.Append(" and VIR.IDPROFIL=")
                l_oCmdSel.Append(l_lIdProfil)
                l_oCmdSel.Append(" and VIR.BANKEMET=N'")
                l_oCmdSel.Append(l_strBank.Replace("'", "''"))
                l_oCmdSel.Append("' and CPTE.COMPTE = VIR.ACCT_FROM AND VIR.IDTRSVIR = TABENV.IDTRSVIR")

                '*********************************************
                'fonction de constitution de la remise htuck
                '*********************************************
                m_MakeSecondLevelGroupmentPrelev(p_oCmd, l_strProfil, l_oCmdSel.ToString, p_iCompteurRemise, p_oRptFile)
                ' Emptied after the call so the next profile's query is built from scratch.
                l_oCmdSel.Remove(0, l_oCmdSel.Length)
                l_ProfilRst.MoveNext()
            Loop 'Profil
            l_ProfilRst.Close()
            l_ProfilRst = Nothing

            ' Reached only when every profile was handed on without an exception; the Finally
            ' drops both builders in either case.
            m_ProcessRemisePrelev = True
        Catch ex As Exception
            FreeDbContext(l_ProfilRst, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException(String.Concat("[11008]", ex.Message, "<!--", ex.StackTrace, "-->"))
            Else
                RaiseComException(String.Concat("[11008]", ex.Message))
            End If
        Finally
            l_oSQLCmd = Nothing
            l_oCmdSel = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opens its own connection to Dsn_Fi and, within one transaction, moves to status 9 each
    ''' remittance in status 2 or 3 that has VIR rows of the given batch, type and entity, logging
    ''' each move in STATUS_REMISE. A remittance is moved only when m_LastCtrlBeforeSend returns "0"
    ''' for it. Returns True if at least one remittance passed and False when none did; errors are
    ''' raised with code [11023].
    ''' </summary>
    Public Function RunPreActionCplmnt(ByVal p_strIdbatch As String, ByVal p_strVirType As String, ByRef p_objOption As REQUESTDATA) As Boolean
        Dim l_cnFiUsage As New ADODB.Connection
        Dim l_cmdFiUsage As New ADODB.Command
        Dim l_sSQLStat As New StringBuilder("", 512)
        Dim l_rstData As ADODB.Recordset = Nothing
        Dim l_iTransId As Integer = 0
        RunPreActionCplmnt = False

        Try
            InitCommand(l_cmdFiUsage, True)

            ' Client-side cursors are used, with read-uncommitted isolation only when Dsn_FiType
            ' is 1; both are set before Open.
            l_cnFiUsage.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            If Dsn_FiType = 1 Then
                l_cnFiUsage.IsolationLevel = IsolationLevelEnum.adXactReadUncommitted
            End If
            l_cnFiUsage.Open(Dsn_Fi)
            InitConnection(l_cnFiUsage)
            l_cmdFiUsage.ActiveConnection = l_cnFiUsage
            ' The level returned by BeginTrans is kept so the Catch can hand it to FreeDbContext
            ' along with the recordset, command and connection.
            l_iTransId = l_cnFiUsage.BeginTrans

            ' Lorsque le statut du vir est bon passer, la remise doit l'etre egalement
            l_sSQLStat.Append("SELECT IDREMISE FROM REMISE WHERE STATUS IN (2,3) AND IDREMISE in (SELECT DISTINCT IDREMISE FROM VIR WHERE IDBATCH = ")
            ' CLng means only numbers reach the SQL text; a non-numeric p_strIdbatch or
            ' p_strVirType throws here and ends in the Catch.
            l_sSQLStat.Append(CLng(p_strIdbatch).ToString)
            l_sSQLStat.Append(" AND VIR_TYPE = ")
            l_sSQLStat.Append(CLng(p_strVirType).ToString)
            l_sSQLStat.Append(" AND VPNAME = '")
            l_sSQLStat.Append(Entity_Name.Replace("'", "''"))
            l_sSQLStat.Append("')")

            l_cmdFiUsage.CommandText = l_sSQLStat.ToString
            l_sSQLStat.Remove(0, l_sSQLStat.Length)
            l_rstData = l_cmdFiUsage.Execute
            Do While l_rstData.EOF = False
                ' A remittance is promoted only when the last check returns exactly "0"; any other
                ' returned text leaves it as it is and it is skipped.
                If String.Compare(m_LastCtrlBeforeSend(l_rstData.Fields("IDREMISE").Value.ToString, p_strVirType, l_cmdFiUsage, p_objOption, Nothing), "0") = 0 Then
                    ' Si le dernier controle passe ok avant l'envoi de la remise.
                    RunPreActionCplmnt = True
                    ' The status change and its history row go through the same command inside the
                    ' open transaction, so they are committed together with all other promotions.
                    l_sSQLStat.Append(" UPDATE REMISE SET STATUS = 9 WHERE VPNAME = '")
                    l_sSQLStat.Append(Entity_Name.Replace("'", "''"))
                    l_sSQLStat.Append("' AND IDREMISE = ")
                    l_sSQLStat.Append(l_rstData.Fields("IDREMISE").Value.ToString)
                    l_cmdFiUsage.CommandText = l_sSQLStat.ToString
                    l_sSQLStat.Remove(0, l_sSQLStat.Length)
                    ' adExecuteNoRecords tells ADO that no recordset is expected from the UPDATE
                    ' and INSERT.
                    l_cmdFiUsage.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    l_sSQLStat.Append("INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES (")
                    l_sSQLStat.Append(l_rstData.Fields("IDREMISE").Value.ToString)
                    l_sSQLStat.Append(",9,{fn now()},'")
                    l_sSQLStat.Append(User_Name.Replace("'", "''"))
                    l_sSQLStat.Append("',N'")
                    l_sSQLStat.Append(FullUser_Name.Replace("'", "''"))
                    l_sSQLStat.Append("')")
                    l_cmdFiUsage.CommandText = l_sSQLStat.ToString
                    l_sSQLStat.Remove(0, l_sSQLStat.Length)
                    l_cmdFiUsage.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If
                l_rstData.MoveNext()
            Loop
            ' Committed only after the whole list is processed; an exception before this point
            ' leaves the transaction to FreeDbContext in the Catch.
            l_cnFiUsage.CommitTrans()
            l_cmdFiUsage = Nothing

            l_cnFiUsage.Close()
            l_cnFiUsage = Nothing
        Catch ex As Exception
            FreeDbContext(l_rstData, l_cmdFiUsage, l_cnFiUsage, l_iTransId)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException(String.Concat("[11023]", ex.Message, "<!--", ex.StackTrace, "-->"))
            Else
                RaiseComException(String.Concat("[11023]", ex.Message))
            End If
        Finally
            l_sSQLStat = Nothing
        End Try
    End Function
#End Region

End Class
