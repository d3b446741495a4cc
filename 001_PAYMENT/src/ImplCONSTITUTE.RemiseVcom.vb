' Groups transfer orders of type 4 into remittances, one profile row at a time, and marks each
' order with the remittance it joins. A setup query from m_SetFirstRegroupment, built over the
' subquery from m_SetTabEnv, gives one row per profile form and issuing bank. For each row, the
' form's settings choose between two modes. In the unit mode every order gets its own remittance.
' Otherwise the orders are read sorted on the enabled grouping keys, and a new remittance starts
' whenever any enabled key differs from the previous order's. Every remittance created adds one to
' the caller's counter, and each order is set to status 6, recorded through UpdateTableStatus and
' passed to m_DisplayListe with the report writer.
Imports System.Text

Partial Public Class ImplCONSTITUTE
    Inherits BASE


#Region "Méthodes privées"


    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT.ImplCONSTITUTE
    ''' Class	 : ImplCONSTITUTE
    ''' Procedure: m_ProcessRemiseVcom
    ''' <summary>
    ''' Constitution des remises pour le module VCOM
    ''' </summary>
    ''' <param name="p_oCmd">[in, out] Variable de type ADODB.Command contenant notre requête à la base</param>
    ''' <param name="p_iCompteurRemise">[in, out] Compteur des remises traitées</param>
    ''' <returns>Boolean indiquant si le traitement c'est bien passé ou non</returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function m_ProcessRemiseVcom(ByRef p_oCmd As ADODB.Command, ByRef p_iCompteurRemise As Integer, ByVal p_lngIdBatch As Long,
                                         ByRef p_oRptFile As System.IO.StreamWriter) As Boolean
        '-------------------------------------------------------------------------------
        Dim objSqlGroupp As New StringBuilder("", 1024)
        Dim objSqlDetail As New StringBuilder("", 512)
        Dim objSqlOrderBy As New StringBuilder("", 512)
        ' One buffer is shared by every order update in both branches, and it is emptied right
        ' after its text is copied to the command, so each UPDATE holds exactly one order.
        Dim objSqlUpdate As New StringBuilder("", 2048)
        Dim objRSEnv As ADODB.Recordset = Nothing
        Dim objRSEnvVir As ADODB.Recordset = Nothing
        Dim lProfilNum As String
        Dim lProfilName As String
        Dim lClientBank As String
        Dim lTabEnv As String = ""
        Dim lUnitRemit As String
        Dim lOrderAgency As String
        Dim lApplicant As String
        Dim lOrdPartie As String
        Dim lAcctFrom As String
        Dim lDateEx As String
        Dim lDateVal As String
        Dim lDevis As String
        Dim lIndicEx As String
        Dim lPrevOrderAgency As String
        Dim lPrevApplicant As String
        Dim lPrevOrdPartie As String
        Dim lPrevAcctFrom As String
        Dim lPrevDateVal As String
        Dim lPrevDateEx As String
        Dim lPrevDevis As String
        Dim lPrevIndicEx As String
        Dim lCurOrderAgency As String
        Dim lCurApplicant As String
        Dim lCurOrdPartie As String
        Dim lCurAcctFrom As String
        Dim lCurDateVal As String
        Dim lCurDateEx As String
        Dim lCurDevis As String
        Dim lCurIndicEx As String
        Dim lIdTrs As String

        ' This starts as True so the first order read gets a remittance. It is set back to
        ' True when a new profile starts, and a change in an enabled key sets it again.
        Dim bCreateNewRemise As Boolean = True
        ' The same value is written into every order of a run, because m_GetRemiseID is only
        ' called when a run starts and this variable is only passed to it then.
        Dim lIdRemise As String = ""

        '-------------------------------------------------------------------------------

        m_ProcessRemiseVcom = False

        Try
            '----- Recuperation des propriétés pour la gestion des informations propres aux donneurs d'ordres
            '----- attention, pour une instance donnée, tous les profils sont traités avec le meme module/variante
            '-------------------------------------------------------------------------------
            ' CREATION TABLE TEMPORAIRE POUR PROFIL ACTIF
            lTabEnv = m_SetTabEnv("4", "", p_oCmd, p_lngIdBatch)

            '-------------------------------------------------------------------------------
            ' RECUPERATION LISTE DE REMISE DU FICHIER DE FRAIS
            m_SetFirstRegroupment("4", objSqlGroupp, lTabEnv, p_lngIdBatch)

            ' The setup query runs once on the shared command, and each of its rows drives one
            ' pass of the outer loop. The command text is replaced by every later query, so the
            ' outer recordset must be read through objRSEnv and not through the command.
            p_oCmd.CommandText = objSqlGroupp.ToString
            objRSEnv = p_oCmd.Execute()

            '-------------------------------------------------------------------------------
            ' Parcours de la liste de remise
            While Not objRSEnv.EOF
                ' The profile number is later put into the SQL without quotes, so it has to be
                ' numeric as read from IDPROFIL.
                lProfilNum = objRSEnv.Fields("IDPROFIL").Value.ToString
                lProfilName = objRSEnv.Fields("PROFORMNAME").Value.ToString.Trim
                lClientBank = objRSEnv.Fields("BANKEMET").Value.ToString.Trim
                '-------------------------------------------------------------------------------
                ' Table ENV présent, récupération nature de traitement

                lUnitRemit = GetValueProfilEx(Service_Name, Dsn_App, lProfilName, "Vcunitremittance", "NO")

                ' Each setting is read by the profile form name with "NO" as its default. The
                ' tests below match only the exact text "YES" (String.Compare and = are case
                ' sensitive here), so any other value, "yes" included, leaves that key off.
                lOrderAgency = GetValueProfilEx(Service_Name, Dsn_App, lProfilName, "Vcsameagencyfordebitedaccount", "NO")
                lApplicant = GetValueProfilEx(Service_Name, Dsn_App, lProfilName, "Vcsameapplicant", "NO")
                lOrdPartie = GetValueProfilEx(Service_Name, Dsn_App, lProfilName, "Vcsamepayor", "NO")
                lAcctFrom = GetValueProfilEx(Service_Name, Dsn_App, lProfilName, "Vcsamedebitedaccount", "NO")
                lDateVal = GetValueProfilEx(Service_Name, Dsn_App, lProfilName, "Vcsamevaluedate", "NO")
                lDateEx = GetValueProfilEx(Service_Name, Dsn_App, lProfilName, "Vcsameexecutiondate", "NO")
                lDevis = GetValueProfilEx(Service_Name, Dsn_App, lProfilName, "Vcsamecurrency", "NO")
                lIndicEx = GetValueProfilEx(Service_Name, Dsn_App, lProfilName, "Vcsameindpayment", "NO")


                '-------------------------------------------------------------------------------
                ' Debut construction How

                If String.Compare(lUnitRemit, "YES") <> 0 Then
                    ' The previous-key values and the new-remittance flag are reset for each
                    ' profile row, so a run never carries over from the orders of the last
                    ' profile.
                    lPrevOrderAgency = ""
                    lPrevApplicant = ""
                    lPrevOrdPartie = ""
                    lPrevAcctFrom = ""
                    lPrevDateVal = ""
                    lPrevDateEx = ""
                    lPrevDevis = ""
                    lPrevIndicEx = ""
                    bCreateNewRemise = True
                    ' The grouped mode joins CPTE to get each debited account's agency code. As
                    ' this is an inner join on CPTE.COMPTE = VIR.ACCT_FROM, an order whose account
                    ' has no CPTE row is not selected here, while the unit-mode query below has no
                    ' such join.
                    objSqlDetail.Append("select VIR.IDTRSVIR,CPTE.CODEAGENCE,VIR.DONORDRE,VIR.PAYEUR,VIR.ACCT_FROM,VIR.OP_DATE,VIR.VAL_DATE,VIR.CURRENCY_AMOUNT,VIR.INDIC_PAIEMENT from VIR,CPTE,(")
                    objSqlDetail.Append(lTabEnv)
                    objSqlDetail.Append(") TABENV  where VIR.VPNAME='")
                    objSqlDetail.Append(Entity_Name.Replace("'", "''"))
                    objSqlDetail.Append("' and VIR.VIR_TYPE=4 ")
                    ' A batch id of 0 selects the orders with no batch at all, and any other value
                    ' selects only that batch.
                    If p_lngIdBatch = 0 Then
                        objSqlDetail.Append(" and VIR.IDBATCH IS NULL ")
                    Else
                        objSqlDetail.Append(" and VIR.IDBATCH = ")
                        objSqlDetail.Append(p_lngIdBatch.ToString())
                    End If
                    objSqlDetail.Append(" and VIR.IDPROFIL=")
                    objSqlDetail.Append(lProfilNum)
                    ' The bank is escaped by doubling quotes and written as an N'' literal, so
                    ' non-ASCII bank codes compare as Unicode text.
                    objSqlDetail.Append(" and CPTE.COMPTE=VIR.ACCT_FROM and VIR.BANKEMET=N'")
                    objSqlDetail.Append(lClientBank.Replace("'", "''"))
                    objSqlDetail.Append("' AND VIR.IDTRSVIR = TABENV.IDTRSVIR")

                    ' The sort keys follow a fixed order: agency, applicant, payer, account,
                    ' execution date, value date, currency, payment indicator. Only enabled keys
                    ' go in. With only Vcsameapplicant and Vcsamecurrency set to "YES", the clause
                    ' is "VIR.DONORDRE,VIR.CURRENCY_AMOUNT". The sort brings equal keys together,
                    ' which the consecutive-row test below needs.
                    If lOrderAgency = "YES" Then objSqlOrderBy.Append("CPTE.CODEAGENCE")
                    If lApplicant = "YES" Then
                        If objSqlOrderBy.Length > 0 Then objSqlOrderBy.Append(",")
                        objSqlOrderBy.Append("VIR.DONORDRE")
                    End If
                    If lOrdPartie = "YES" Then
                        If objSqlOrderBy.Length > 0 Then objSqlOrderBy.Append(",")
                        objSqlOrderBy.Append("VIR.PAYEUR")
                    End If
                    If lAcctFrom = "YES" Then
                        If objSqlOrderBy.Length > 0 Then objSqlOrderBy.Append(",")
                        objSqlOrderBy.Append("VIR.ACCT_FROM")
                    End If
                    If lDateEx = "YES" Then
                        If objSqlOrderBy.Length > 0 Then objSqlOrderBy.Append(",")
                        objSqlOrderBy.Append("VIR.OP_DATE")
                    End If
                    If lDateVal = "YES" Then
                        If objSqlOrderBy.Length > 0 Then objSqlOrderBy.Append(",")
                        objSqlOrderBy.Append("VIR.VAL_DATE")
                    End If
                    If lDevis = "YES" Then
                        If objSqlOrderBy.Length > 0 Then objSqlOrderBy.Append(",")
                        objSqlOrderBy.Append("VIR.CURRENCY_AMOUNT")
                    End If
                    If lIndicEx = "YES" Then
                        If objSqlOrderBy.Length > 0 Then objSqlOrderBy.Append(",")
                        objSqlOrderBy.Append("VIR.INDIC_PAIEMENT")
                    End If
                    ' If no key is enabled, no order by is added. Every key then stays empty on
                    ' both sides, so only the first order creates a remittance and all orders of
                    ' the profile join it.
                    If objSqlOrderBy.Length <> 0 Then
                        objSqlDetail.Append(" order by ")
                        objSqlDetail.Append(objSqlOrderBy.ToString)
                        objSqlOrderBy.Remove(0, objSqlOrderBy.Length)
                    End If
                    ' Creation dataset regroupement 
                    p_oCmd.CommandText = objSqlDetail.ToString
                    ' The detail buffer is emptied once its text is on the command, so the next
                    ' profile row builds its query from nothing.
                    objSqlDetail.Remove(0, objSqlDetail.Length)
                    objRSEnvVir = p_oCmd.Execute

                    While Not objRSEnvVir.EOF
                        lIdTrs = objRSEnvVir.Fields("IDTRSVIR").Value.ToString
                        If String.Compare(lOrderAgency, "YES") = 0 Then
                            ' DBNull.Value.ToString gives an empty string as well, so a null
                            ' column ends up as "" on either path.
                            If objRSEnvVir.Fields("CODEAGENCE").Value Is Nothing Then
                                lCurOrderAgency = ""
                            Else
                                lCurOrderAgency = objRSEnvVir.Fields("CODEAGENCE").Value.ToString.Trim
                            End If
                        Else
                            ' A disabled key is set to "" on both the current and the previous
                            ' side, so it can never cause a new remittance.
                            lCurOrderAgency = ""
                            lPrevOrderAgency = ""
                        End If

                        If String.Compare(lApplicant, "YES") = 0 Then
                            If objRSEnvVir.Fields("DONORDRE").Value Is Nothing Then
                                lCurApplicant = ""
                            Else
                                lCurApplicant = objRSEnvVir.Fields("DONORDRE").Value.ToString.Trim
                            End If
                        Else
                            lCurApplicant = ""
                            lPrevApplicant = ""
                        End If

                        If String.Compare(lOrdPartie, "YES") = 0 Then
                            If objRSEnvVir.Fields("PAYEUR").Value Is Nothing Then
                                lCurOrdPartie = ""
                            Else
                                lCurOrdPartie = objRSEnvVir.Fields("PAYEUR").Value.ToString.Trim
                            End If
                        Else
                            lCurOrdPartie = ""
                            lPrevOrdPartie = ""
                        End If

                        If String.Compare(lAcctFrom, "YES") = 0 Then
                            If objRSEnvVir.Fields("ACCT_FROM").Value Is Nothing Then
                                lCurAcctFrom = ""
                            Else
                                lCurAcctFrom = objRSEnvVir.Fields("ACCT_FROM").Value.ToString.Trim
                            End If
                        Else
                            lCurAcctFrom = ""
                            lPrevAcctFrom = ""
                        End If

                        ' Dates are kept as their ToString text and are not trimmed, so two values
                        ' only match if their text forms are the same.
                        If String.Compare(lDateEx, "YES") = 0 Then
                            If objRSEnvVir.Fields("OP_DATE").Value Is Nothing Then
                                lCurDateEx = ""
                            Else
                                lCurDateEx = objRSEnvVir.Fields("OP_DATE").Value.ToString
                            End If
                        Else
                            lCurDateEx = ""
                            lPrevDateEx = ""
                        End If

                        If String.Compare(lDateVal, "YES") = 0 Then
                            If objRSEnvVir.Fields("VAL_DATE").Value Is Nothing Then
                                lCurDateVal = ""
                            Else
                                lCurDateVal = objRSEnvVir.Fields("VAL_DATE").Value.ToString
                            End If
                        Else
                            lCurDateVal = ""
                            lPrevDateVal = ""
                        End If

                        If String.Compare(lDevis, "YES") = 0 Then
                            If objRSEnvVir.Fields("CURRENCY_AMOUNT").Value Is Nothing Then
                                lCurDevis = ""
                            Else
                                lCurDevis = objRSEnvVir.Fields("CURRENCY_AMOUNT").Value.ToString.Trim
                            End If
                        Else
                            lCurDevis = ""
                            lPrevDevis = ""
                        End If

                        If String.Compare(lIndicEx, "YES") = 0 Then
                            If objRSEnvVir.Fields("INDIC_PAIEMENT").Value Is Nothing Then
                                lCurIndicEx = ""
                            Else
                                lCurIndicEx = objRSEnvVir.Fields("INDIC_PAIEMENT").Value.ToString.Trim
                            End If
                        Else
                            lCurIndicEx = ""
                            lPrevIndicEx = ""
                        End If
                        ' Check Info consécutive 
                        If lCurOrderAgency <> lPrevOrderAgency OrElse lCurApplicant <> lPrevApplicant OrElse
                            lCurOrdPartie <> lPrevOrdPartie OrElse lCurAcctFrom <> lPrevAcctFrom OrElse
                            lCurDateVal <> lPrevDateVal OrElse lCurDateEx <> lPrevDateEx OrElse
                            lCurDevis <> lPrevDevis OrElse lCurIndicEx <> lPrevIndicEx Then
                            ' With applicant and currency enabled and sorted rows (A,EUR),
                            ' (A,EUR), (A,USD), (B,EUR), this fires on rows 3 and 4. Row 1 already
                            ' has the flag set, so three remittances are made, holding 2, 1 and 1
                            ' orders.
                            bCreateNewRemise = True
                        End If

                        ' Moving to the next row here does no harm, as all the fields this order
                        ' needs were copied into local variables above.
                        objRSEnvVir.MoveNext()
                        '-------------------------------------------------------------------------------
                        ' Debut création remise
                        If bCreateNewRemise Then
                            ' A new remittance starts a run. The counter is passed ByRef and is
                            ' never reset here, so it adds to the caller's value across all
                            ' profiles.
                            m_GetRemiseID(p_oCmd, lIdRemise, "4", "2", "", "", "")
                            bCreateNewRemise = False
                            ' The previous keys only change when a remittance starts. Within a run
                            ' they already equal the current keys, so copying them again would
                            ' change nothing.
                            lPrevOrderAgency = lCurOrderAgency
                            lPrevApplicant = lCurApplicant
                            lPrevOrdPartie = lCurOrdPartie
                            lPrevAcctFrom = lCurAcctFrom
                            lPrevDateVal = lCurDateVal
                            lPrevDateEx = lCurDateEx
                            lPrevDevis = lCurDevis
                            lPrevIndicEx = lCurIndicEx
                            p_iCompteurRemise += 1
                        End If
                        ' Mise à jour de l'ordre de virement 
                        objSqlUpdate.Append("update VIR set STATUS=6,STATUS_DATE={fn now()},IDREMISE=")
                        ' The order is set to status 6 with the database time through the ODBC {fn
                        ' now()} escape. The user names and the entity are escaped by doubling
                        ' quotes, while the order id comes unquoted from the IDTRSVIR column.
                        objSqlUpdate.Append(lIdRemise)
                        objSqlUpdate.Append(",STATUS_VUNAME='")
                        objSqlUpdate.Append(User_Name.Replace("'", "''"))
                        objSqlUpdate.Append("',STATUS_FULLVUNAME=N'")
                        objSqlUpdate.Append(FullUser_Name.Replace("'", "''"))
                        objSqlUpdate.Append("' where VPNAME='")
                        objSqlUpdate.Append(Entity_Name.Replace("'", "''"))
                        objSqlUpdate.Append("' and VIR_TYPE=4 and IDTRSVIR=")
                        objSqlUpdate.Append(lIdTrs)
                        p_oCmd.CommandText = objSqlUpdate.ToString
                        objSqlUpdate.Remove(0, objSqlUpdate.Length)
                        ' The UPDATE and the status record below run for each order before the
                        ' next row is looked at. So when an exception is thrown, the orders
                        ' already handled keep status 6.
                        p_oCmd.Execute()
                        ' Mise à jour du status "Mouvement d'ordre" dans la table
                        UpdateTableStatus(p_oCmd, lIdTrs, "6", User_Name, FullUser_Name, "", "", "", "", "", "STATUS_VIR", "")

                        ' Each order is passed with the report writer to m_DisplayListe, in the
                        ' same order the rows were read.
                        m_DisplayListe("vcom", p_oCmd, lIdTrs, p_oRptFile)
                    End While ' EOF objRSEnvVir
                    ' The inner recordset is closed for each profile row, because the next row
                    ' opens a new one with the same variable.
                    objRSEnvVir.Close()
                    objRSEnvVir = Nothing

                Else ' Donneur d'ordre groupé
                    ' This selection has no order by, because each order is handled on its own. It
                    ' keeps to the issuing bank of the current row, as the grouped selection does.
                    objSqlDetail.Append("select VIR.IDTRSVIR from VIR,(")
                    objSqlDetail.Append(lTabEnv)
                    objSqlDetail.Append(") TABENV  where VIR.VPNAME='")
                    objSqlDetail.Append(Entity_Name.Replace("'", "''"))
                    objSqlDetail.Append("' and VIR.VIR_TYPE=4 ")
                    If p_lngIdBatch = 0 Then
                        objSqlDetail.Append(" and VIR.IDBATCH IS NULL ")
                    Else
                        objSqlDetail.Append(" and VIR.IDBATCH = ")
                        objSqlDetail.Append(p_lngIdBatch.ToString())
                    End If
                    objSqlDetail.Append(" and VIR.IDPROFIL=")
                    objSqlDetail.Append(lProfilNum)

                    ' Unit mode filters on the same entity, type, batch, profile and bank as the
                    ' grouped mode, but it has no CPTE join and no sort.
                    objSqlDetail.Append(" and VIR.BANKEMET=N'")
                    objSqlDetail.Append(lClientBank.Replace("'", "''"))
                    objSqlDetail.Append("' AND VIR.IDTRSVIR = TABENV.IDTRSVIR")

                    p_oCmd.CommandText = objSqlDetail.ToString
                    objSqlDetail.Remove(0, objSqlDetail.Length)
                    objRSEnvVir = p_oCmd.Execute
                    ' Each order gets its own remittance and raises the counter, so a profile row
                    ' with 5 orders adds 5.
                    While Not objRSEnvVir.EOF
                        lIdTrs = objRSEnvVir.Fields("IDTRSVIR").Value.ToString
                        ' Creation remise
                        m_GetRemiseID(p_oCmd, lIdRemise, "4", "2", "", "", "")
                        p_iCompteurRemise += 1
                        ' Mise à jour de l'ordre de virement 
                        objSqlUpdate.Append("update VIR set STATUS=6,STATUS_DATE={fn now()},IDREMISE=")
                        objSqlUpdate.Append(lIdRemise)
                        objSqlUpdate.Append(",STATUS_VUNAME='")
                        objSqlUpdate.Append(User_Name.Replace("'", "''"))
                        objSqlUpdate.Append("',STATUS_FULLVUNAME=N'")
                        objSqlUpdate.Append(FullUser_Name.Replace("'", "''"))
                        objSqlUpdate.Append("' where VPNAME='")
                        objSqlUpdate.Append(Entity_Name.Replace("'", "''"))
                        objSqlUpdate.Append("' and VIR_TYPE=4 and IDTRSVIR=")
                        objSqlUpdate.Append(lIdTrs)
                        p_oCmd.CommandText = objSqlUpdate.ToString
                        objSqlUpdate.Remove(0, objSqlUpdate.Length)
                        p_oCmd.Execute()
                        ' Mise à jour du status "Mouvement d'ordre" dans la table
                        UpdateTableStatus(p_oCmd, lIdTrs, "6", User_Name, FullUser_Name, "", "", "", "", "", "STATUS_VIR", "")

                        m_DisplayListe("vcom", p_oCmd, lIdTrs, p_oRptFile)

                        objRSEnvVir.MoveNext()
                    End While
                    objRSEnvVir.Close()
                    objRSEnvVir = Nothing
                End If

                ' The outer recordset moves only after all the orders of the current profile row
                ' are done, since both loops share one command.
                objRSEnv.MoveNext()
            End While
            objRSEnv.Close()
            objRSEnv = Nothing
            '-------------------------------------------------------------------------------

            objSqlGroupp = Nothing
            objSqlDetail = Nothing
            objSqlUpdate = Nothing
            objSqlOrderBy = Nothing
            ' The result was set to False before the Try, and it only becomes True here, after
            ' every profile row is done.
            m_ProcessRemiseVcom = True

        Catch ex As Exception
            objSqlGroupp = Nothing
            objSqlDetail = Nothing
            objSqlUpdate = Nothing
            objSqlOrderBy = Nothing


            ' Si recordset ouverts lors d'une erreur, on les ferme
            Dim oCmd As ADODB.Command = Nothing
            Dim oCnx As ADODB.Connection = Nothing

            ' Each recordset is passed to FreeDbContext on its own, with the command and
            ' connection locals set back to Nothing between the two calls, so both calls get the
            ' same empty values.
            FreeDbContext(objRSEnv, oCmd, oCnx, 0)

            oCmd = Nothing
            oCnx = Nothing
            FreeDbContext(objRSEnvVir, oCmd, oCnx, 0)

            ' Only the first error caught while WriteStackTrace is False has its stack trace
            ' added, inside <!-- --> markers. The flag is then set, so later errors send just the
            ' [11006] code and the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True

                ' Lever une erreur dans le LOG
                RaiseComException("[11006]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[11006]" & ex.Message)
            End If
            ' Retourne la valeur de la fonction à Faux
        End Try
        '-------------------------------------------------------------------------------
    End Function


#End Region 'Méthodes privées


End Class
