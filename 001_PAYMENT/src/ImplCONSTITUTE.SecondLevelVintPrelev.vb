' Assigns transfer and direct-debit lines to remittances ("remises") and writes each line's result
' to a report. The grouped methods read grouping flags from a named profile, add an ORDER BY for
' the enabled columns to the caller's SELECT, and walk the sorted rows, opening a new remittance
' whenever the enabled key values change from the previous row. The unitary method opens one
' remittance per row. Every row read is updated to STATUS=6 with its remittance id, then passed to
' UpdateTableStatus and m_DisplayListe. All statements run through the caller's p_oCmd, and
' p_iCompteurRemise counts the remittances opened across calls.
Option Strict Off
Option Explicit On
Imports COMMONPAY 

Imports ADODB
Imports System.Data.SqlClient
Imports System.Text
Imports System.IO
Imports Sage.Eb.Sync.Data

Partial Public Class ImplCONSTITUTE
    Inherits BASE


    '**************************************************************************************************************************************
    Private Sub m_MakeSecondLevelGroupmentVint(ByRef p_oCmd As ADODB.Command, ByVal p_strProfilName As String, ByVal p_strSqlSortRemise As String, ByRef p_iCompteurRemise As Integer, ByRef p_oRptFile As StreamWriter)
        '' VIREMENT
        Dim strProfilEmetteurAgence As String
        ' Groups VIR_TYPE=3 transfers ("vint"). Each profile flag set to YES adds one column both
        ' to the sort and to the grouping key, so rows that share a key come out next to each
        ' other and fall into one remittance. The method expects p_strSqlSortRemise to be a SELECT
        ' with no ORDER BY that exposes the CPTE and VIR aliases and returns IDTRSVIR plus every
        ' column an enabled flag reads.
        Dim strProfilDonneurDOrdre As String
        Dim strProfilPayeur As String
        Dim strProfilPaye As String
        Dim strProfilDateExecution As String
        Dim strProfilDateValeur As String
        Dim strProfilDevise As String
        Dim strProfilVirementCommercial As String
        Dim strProfilPriorite As String
        Dim strProfilExecPriorit As String
        Dim strFeesImputation As String
        ' Comma-separated list of the ORDER BY columns, built in the fixed order of the flag
        ' checks below, so that order is also the sort precedence.
        Dim sbGroupmentCriterion As New StringBuilder("", 512)
        Dim sbSQL As New StringBuilder("", 2048)
        Dim rsTRS As Recordset = Nothing

        ' The strVal* variables hold the key of the remittance now being filled, and each row is
        ' compared against it.
        Dim strValDonneurAgence As String
        Dim strValDonneurDordre As String
        Dim strValDonneurPayeur As String
        Dim strValDonneurPaye As String
        Dim strValDonneurDateExecution As String
        Dim strValDonneurDateValeur As String
        Dim strValDonneurDevise As String
        Dim strValDonneurVirementCommercial As String
        Dim strValDonneurPriorite As String
        Dim strValFeesImputation As String = ""

        ' The strCol* variables first hold the SQL column names used to build the ORDER BY, then
        ' are reused in the loop to hold the current row's values.
        Dim strColDonneurAgence As String
        Dim strColDonneurDordre As String
        Dim strColPayeur As String
        Dim strColPaye As String
        Dim strColDateExecution As String
        Dim strColDateValeur As String
        Dim strColDevise As String
        Dim strColVirementCommercial As String
        Dim strColPriorite As String
        Dim strColFeesImputation As String

        ' Starts True so that the first row opens a remittance even when its key equals the empty
        ' starting key.
        Dim blnFirstCreateRemise As Boolean = True
        ' Filled by m_GetRemiseID and written as IDREMISE on every row of the group, until the
        ' next call replaces it.
        Dim strGroupmentID As String
        Dim strIDTRS As String


        strGroupmentID = ""
        Try

            strValDonneurAgence = ""
            strValDonneurDordre = ""
            strValDonneurPayeur = ""
            strValDonneurPaye = ""
            strValDonneurDateExecution = ""
            strValDonneurDateValeur = ""
            strValDonneurDevise = ""
            strValDonneurVirementCommercial = ""
            strValDonneurPriorite = ""
            'get profil
            strProfilEmetteurAgence = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visameagencyfordebitedaccount", "NO")
            ' Each flag defaults to "NO" when the profile lacks the key. String.Compare here is
            ' case-sensitive, so only the exact text "YES" enables a criterion and "yes" leaves it
            ' off.
            strProfilDonneurDOrdre = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visameapplicant", "NO")
            strProfilPayeur = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamepayor", "NO")
            strProfilPaye = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamedebitedaccount", "NO")
            strProfilDateExecution = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visameexecutiondate", "NO")
            strProfilDateValeur = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamevaluedate", "NO")
            strProfilDevise = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamecurrency", "NO")
            strProfilVirementCommercial = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Videbittype", "NO")
            strProfilPriorite = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamertgs", "NO")
            ' Videbittype is not a grouping flag. It is passed to m_GetRemiseID as a value, and
            ' any value other than "0", "1" or "2", including a missing one read as "NO", becomes
            ' "1".
            If (strProfilVirementCommercial <> "0" AndAlso strProfilVirementCommercial <> "1" AndAlso strProfilVirementCommercial <> "2") Then
                strProfilVirementCommercial = "1"
            End If
            ' Visamepriority controls grouping on VIR.EXECPRIORIT. Its column name and values are
            ' held in the strColVirementCommercial/strValDonneurVirementCommercial pair.
            strProfilExecPriorit = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamepriority", "NO")
            strFeesImputation = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamefeesimputation", "NO")

            ' Agency is checked first, so it needs no leading comma. Each later criterion adds a
            ' comma only when the list already has text, which avoids a leading comma when earlier
            ' flags are off.
            If String.Compare(strProfilEmetteurAgence, "YES") = 0 Then
                strColDonneurAgence = "CPTE.CODEAGENCE"
                sbGroupmentCriterion.Append(strColDonneurAgence)
            End If
            If String.Compare(strProfilDonneurDOrdre, "YES") = 0 Then
                strColDonneurDordre = "VIR.DONORDRE"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColDonneurDordre)
            End If

            If String.Compare(strProfilPayeur, "YES") = 0 Then
                strColPayeur = "VIR.PAYEUR"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColPayeur)
            End If

            If String.Compare(strProfilPaye, "YES") = 0 Then
                strColPaye = "VIR.ACCT_FROM"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColPaye)
            End If

            If String.Compare(strProfilDateExecution, "YES") = 0 Then
                strColDateExecution = "VIR.OP_DATE"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColDateExecution)
            End If

            If String.Compare(strProfilDateValeur, "YES") = 0 Then
                strColDateValeur = "VIR.VAL_DATE"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColDateValeur)
            End If

            If String.Compare(strProfilDevise, "YES") = 0 Then
                strColDevise = "VIR.CURRENCY_AMOUNT"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColDevise)
            End If

            If String.Compare(strProfilPriorite, "YES") = 0 Then
                strColPriorite = "VIR.EXECRTGS"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColPriorite)
            End If

            If String.Compare(strProfilExecPriorit, "YES") = 0 Then
                ' The column for Visamepriority is stored in the variable named for the
                ' commercial-transfer criterion. The loop below reads EXECPRIORIT into that same
                ' variable.
                strColVirementCommercial = "VIR.EXECPRIORIT"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColVirementCommercial)
            End If

            If String.Compare(strFeesImputation, "YES") = 0 Then
                strColFeesImputation = "VIR.IMP_FRAIS"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColFeesImputation)
            End If

            ' The ORDER BY is added to the end of the caller's text, so a query that already ends
            ' in ORDER BY, GROUP BY tail clauses or a UNION would make the statement invalid or
            ' change its meaning.
            sbSQL.Append(p_strSqlSortRemise)
            ' With no flag enabled there is no ORDER BY, every row's key stays empty, and the
            ' whole result becomes a single remittance.
            If sbGroupmentCriterion.Length <> 0 Then
                sbSQL.Append(" order by ")
                sbSQL.Append(sbGroupmentCriterion.ToString())
            End If

            p_oCmd.CommandText = sbSQL.ToString()

            ' Clears the builder for reuse by the per-row UPDATE. CommandText already holds its
            ' own string, so clearing does not affect it.
            sbSQL.Remove(0, sbSQL.Length)

            rsTRS = p_oCmd.Execute()
            While Not rsTRS.EOF
                ' The row id is captured as text because the row is left by MoveNext before the
                ' UPDATE that needs it.
                strIDTRS = rsTRS.Fields("IDTRSVIR").Value.ToString()
                ' For each enabled criterion the row value is read and trimmed. A null column
                ' comes back as DBNull, whose ToString gives "", so missing values group together
                ' with empty ones.
                If String.Compare(strProfilEmetteurAgence, "YES") = 0 Then
                    If rsTRS.Fields("CODEAGENCE").Value Is Nothing Then
                        strColDonneurAgence = ""
                    Else
                        strColDonneurAgence = rsTRS.Fields("CODEAGENCE").Value.ToString().Trim
                    End If
                Else
                    ' When a criterion is off, both the row value and the remittance key are
                    ' forced to "", so that criterion can never trigger a new remittance.
                    strColDonneurAgence = ""
                    strValDonneurAgence = ""
                End If

                If String.Compare(strProfilDonneurDOrdre, "YES") = 0 Then
                    If rsTRS.Fields("DONORDRE").Value Is Nothing Then
                        strColDonneurDordre = ""
                    Else
                        strColDonneurDordre = rsTRS.Fields("DONORDRE").Value.ToString().Trim
                    End If
                Else
                    strColDonneurDordre = ""
                    strValDonneurDordre = ""
                End If

                If String.Compare(strProfilPayeur, "YES") = 0 Then
                    If rsTRS.Fields("PAYEUR").Value Is Nothing Then
                        strColPayeur = ""
                    Else
                        strColPayeur = rsTRS.Fields("PAYEUR").Value.ToString().Trim
                    End If
                Else
                    strColPayeur = ""
                    strValDonneurPayeur = ""
                End If

                If String.Compare(strProfilPaye, "YES") = 0 Then
                    If rsTRS.Fields("ACCT_FROM").Value Is Nothing Then
                        strColPaye = ""
                    Else
                        strColPaye = rsTRS.Fields("ACCT_FROM").Value.ToString().Trim
                    End If
                Else
                    strColPaye = ""
                    strValDonneurPaye = ""
                End If

                If String.Compare(strProfilDateValeur, "YES") = 0 Then
                    If rsTRS.Fields("VAL_DATE").Value Is Nothing Then
                        strColDateValeur = ""
                    Else
                        ' Dates are compared by their ToString text and are not trimmed, so two
                        ' values split into separate remittances only if their text forms differ.
                        strColDateValeur = rsTRS.Fields("VAL_DATE").Value.ToString()
                    End If
                Else
                    strColDateValeur = ""
                    strValDonneurDateValeur = ""
                End If

                If String.Compare(strProfilDateExecution, "YES") = 0 Then
                    If rsTRS.Fields("OP_DATE").Value Is Nothing Then
                        strColDateExecution = ""
                    Else
                        strColDateExecution = rsTRS.Fields("OP_DATE").Value.ToString()
                    End If
                Else
                    strColDateExecution = ""
                    strValDonneurDateExecution = ""
                End If

                If String.Compare(strProfilDevise, "YES") = 0 Then
                    If rsTRS.Fields("CURRENCY_AMOUNT").Value Is Nothing Then
                        strColDevise = ""
                    Else
                        strColDevise = rsTRS.Fields("CURRENCY_AMOUNT").Value.ToString().Trim
                    End If
                Else
                    strColDevise = ""
                    strValDonneurDevise = ""
                End If

                If String.Compare(strProfilPriorite, "YES") = 0 Then
                    If rsTRS.Fields("EXECRTGS").Value Is Nothing Then
                        strColPriorite = ""
                    Else
                        strColPriorite = rsTRS.Fields("EXECRTGS").Value.ToString().Trim
                    End If
                Else
                    strColPriorite = ""
                    strValDonneurPriorite = ""
                End If

                If String.Compare(strProfilExecPriorit, "YES") = 0 Then
                    If rsTRS.Fields("EXECPRIORIT").Value Is Nothing Then
                        strColVirementCommercial = ""
                    Else
                        strColVirementCommercial = rsTRS.Fields("EXECPRIORIT").Value.ToString()
                    End If
                Else
                    strColVirementCommercial = ""
                    strValDonneurVirementCommercial = ""
                End If

                If String.Compare(strFeesImputation, "YES") = 0 Then
                    ' IMP_FRAIS is read only when the fees flag is on. With the flag off, both
                    ' sides of its comparison stay "".
                    strColFeesImputation = rsTRS.Fields("IMP_FRAIS").Value.ToString().Trim
                Else
                    strColFeesImputation = ""
                End If

                ' Any difference in an enabled criterion opens a remittance. For example, with
                ' only Visameapplicant on and sorted DONORDRE values A, A, B, the first row opens
                ' remittance 1 (initial flag), the second row matches A, and the third row
                ' differs, which opens remittance 2 and adds 2 to the counter.
                If (strColDonneurAgence <> strValDonneurAgence OrElse strColDonneurDordre <> strValDonneurDordre OrElse
                strColPayeur <> strValDonneurPayeur OrElse strColPaye <> strValDonneurPaye OrElse
                strColDateValeur <> strValDonneurDateValeur OrElse strColDateExecution <> strValDonneurDateExecution OrElse
                strColDevise <> strValDonneurDevise OrElse strColVirementCommercial <> strValDonneurVirementCommercial OrElse
                strColPriorite <> strValDonneurPriorite OrElse strColFeesImputation <> strValFeesImputation) Then
                    blnFirstCreateRemise = True
                End If
                ' Advancing here is safe because the id and every key value have already been
                ' copied out of the current row.
                rsTRS.MoveNext()

                If blnFirstCreateRemise Then
                    ' Opens the new remittance. The fixed arguments "3" and "2" go with the
                    ' normalised debit type; the VIR update below also filters on VIR_TYPE=3.
                    m_GetRemiseID(p_oCmd, strGroupmentID, "3", "2", strProfilVirementCommercial, "0", "0")
                    blnFirstCreateRemise = False
                    ' The row that opened the remittance becomes its reference key, and later rows
                    ' stay in it until one of their enabled values differs.
                    strValDonneurAgence = strColDonneurAgence
                    strValDonneurDordre = strColDonneurDordre
                    strValDonneurPayeur = strColPayeur
                    strValDonneurPaye = strColPaye
                    strValDonneurDateValeur = strColDateValeur
                    strValDonneurDateExecution = strColDateExecution
                    strValDonneurDevise = strColDevise
                    strValDonneurVirementCommercial = strColVirementCommercial
                    strValDonneurPriorite = strColPriorite
                    strValFeesImputation = strColFeesImputation
                    ' ByRef counter, so the caller sees the running total of remittances opened,
                    ' added to whatever it held before the call. An empty result set leaves it
                    ' unchanged.
                    p_iCompteurRemise = p_iCompteurRemise + 1
                End If

                ' Marks the line as status 6 and links it to the current remittance. {fn now()} is
                ' the ODBC escape for the current timestamp, resolved by the driver.
                sbSQL.Append("update VIR set STATUS=6,STATUS_DATE={fn now()},IDREMISE=") ' STATUS_DATE={fn now()}  juste pour SQL Server( voir spec oracle)
                sbSQL.Append(strGroupmentID)
                sbSQL.Append(",STATUS_VUNAME='")
                ' Single quotes are doubled so the names stay inside their SQL string literals. A
                ' Nothing user or entity name is written as an empty string.
                sbSQL.Append(If(User_Name, "").Replace("'", "''"))
                ' The N prefix makes the full user name a Unicode literal on SQL Server, so
                ' non-ASCII characters are kept.
                sbSQL.Append("',STATUS_FULLVUNAME=N'")
                sbSQL.Append(FullUser_Name.Replace("'", "''"))
                sbSQL.Append("' where VPNAME='")
                sbSQL.Append(If(Entity_Name, "").Replace("'", "''"))
                ' The entity and VIR_TYPE filters limit the update to the current entity's
                ' transfers even if IDTRSVIR were reused across types or entities.
                sbSQL.Append("' and  VIR_TYPE=3 and IDTRSVIR=")
                sbSQL.Append(strIDTRS)


                p_oCmd.CommandText = sbSQL.ToString()

                sbSQL.Remove(0, sbSQL.Length)
                ' The same command object that produced rsTRS is reused for the UPDATE and for the
                ' helper calls, so its CommandText is overwritten while the recordset stays open.
                p_oCmd.Execute()

                ' Records the same status 6 for this line through the shared status routine, with
                ' the current user names and "STATUS_VIR" as the status target.
                Me.UpdateTableStatus(p_oCmd, strIDTRS, "6", User_Name, FullUser_Name, "", "", "", "", "", "STATUS_VIR", "")

                ' Writes the processed line to the report stream under the "vint" layout. This
                ' runs after the update, so the report sees the line already attached to its
                ' remittance.
                m_DisplayListe("vint", p_oCmd, strIDTRS, p_oRptFile)
            End While
            ' Reached only when every row has been processed. Any failure jumps to the Catch,
            ' which releases the recordset there instead.
            rsTRS.Close()
            rsTRS = Nothing
            sbGroupmentCriterion = Nothing
            sbSQL = Nothing

        Catch excep As Exception
            sbGroupmentCriterion = Nothing
            sbSQL = Nothing

            ' Releases the recordset, which may still be Nothing if the failure happened before
            ' Execute.
            FreeDbContext(rsTRS, Nothing, Nothing, 0)

            ' WriteStackTrace is shared state. Only the first failure while it is False embeds the
            ' stack trace inside an HTML comment, and it is then set so later failures report the
            ' [11017] code and message alone.
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[11017]" & excep.Message & "<!--" & excep.StackTrace & "-->")
            Else
                RaiseComException("[11017]" & excep.Message)
            End If

        End Try
    End Sub

    '************************************************************************************************************************************

    '************************************************************************************************************************************
    Private Sub m_MakeSecondLevelGroupmentUnitaryVint(ByRef p_oCmd As ADODB.Command, ByVal p_strSqlSortRemise As String, ByRef p_iCompteurRemise As Integer, ByRef p_oRptFile As StreamWriter)
        '' VIR Et TF Unitaire
        Dim rsTRS As Recordset = Nothing
        ' Unitary transfer mode: runs the caller's query as given, with no added sort, and gives
        ' every VIR_TYPE=3 row its own remittance. For example, 4 rows open 4 remittances and add
        ' 4 to p_iCompteurRemise.
        Dim strIDTRS As String
        Dim sbSQL As New StringBuilder("", 1024)
        Dim strGroupmentID As String
        strGroupmentID = ""
        Try

            ' Unlike the grouped modes, no ORDER BY is added because no rows share a remittance,
            ' so row order only affects the order of the report lines.
            p_oCmd.CommandText = p_strSqlSortRemise
            rsTRS = p_oCmd.Execute()
            While Not rsTRS.EOF
                strIDTRS = rsTRS.Fields("IDTRSVIR").Value.ToString()
                ' A new remittance for every row, with the debit-type argument fixed to "1"
                ' instead of a value read from a profile.
                m_GetRemiseID(p_oCmd, strGroupmentID, "3", "2", "1", "0", "0")
                ' Counter rises once per row because each row is its own remittance.
                p_iCompteurRemise = p_iCompteurRemise + 1
                sbSQL.Append("update VIR set STATUS=6,STATUS_DATE={fn now()},IDREMISE=") ' STATUS_DATE={fn now()}  juste pour SQL Server( voir spec oracle)
                sbSQL.Append(strGroupmentID)
                sbSQL.Append(",STATUS_VUNAME='")
                sbSQL.Append(If(User_Name, "").Replace("'", "''"))
                sbSQL.Append("',STATUS_FULLVUNAME=N'")
                sbSQL.Append(FullUser_Name.Replace("'", "''"))
                sbSQL.Append("' where VPNAME='")
                sbSQL.Append(If(Entity_Name, "").Replace("'", "''"))
                sbSQL.Append("' and VIR_TYPE=3 and IDTRSVIR=")
                sbSQL.Append(strIDTRS)

                p_oCmd.CommandText = sbSQL.ToString()
                sbSQL.Remove(0, sbSQL.Length)
                p_oCmd.Execute()

                'maj status des TRS
                Me.UpdateTableStatus(p_oCmd, strIDTRS, "6", User_Name, FullUser_Name, "", "", "", "", "", "STATUS_VIR", "")

                'maj du log 
                m_DisplayListe("vint", p_oCmd, strIDTRS, p_oRptFile)

                ' Advanced only after the update, status and report steps, because those use the
                ' id captured from the current row.
                rsTRS.MoveNext()
            End While
            rsTRS.Close()
            rsTRS = Nothing
            sbSQL = Nothing

        Catch excep As Exception
            sbSQL = Nothing
            FreeDbContext(rsTRS, Nothing, Nothing, 0)
            If WriteStackTrace = False Then
                WriteStackTrace = True
                ' This mode reports failures with code [11018], the same code the direct-debit
                ' grouping uses, and follows the same WriteStackTrace rule.
                RaiseComException("[11018]" & excep.Message & "<!--" & excep.StackTrace & "-->")
            Else
                RaiseComException("[11018]" & excep.Message)
            End If
        End Try
    End Sub
    ' <COMPATIBILITE MANCOMM_R2_2_0>
    '************************************************************************************************************************************
    Private Sub m_MakeSecondLevelGroupmentPrelev(ByRef p_oCmd As ADODB.Command, ByVal p_strProfilName As String, ByVal p_strSqlSortRemise As String, ByRef p_iCompteurRemise As Integer, ByRef p_oRptFile As StreamWriter)
        '' PRELEVEMENT
        Dim strProfilDonneurDOrdre As String
        ' Groups VIR_TYPE=6 direct debits ("prelev") with the same sort-then-compare method as the
        ' transfer grouping, using "pr" profile keys. It adds grouping on presentation agency,
        ' mode, payee, finality, a reason-length class and an optional sequence. The caller's
        ' query must return every column that an enabled flag reads, including SEQ when sequence
        ' grouping is on.
        Dim strProfilEmetteurAgence As String
        Dim strProfilOstypePRLV As String
        Dim strProfilPaye As String
        Dim strProfilPayeur As String
        Dim strProfilDateExecution As String
        Dim strProfilDateValeur As String
        Dim strProfilDevise As String
        Dim strProfilMotif As String
        Dim strProfilNaturePrestation As String

        Dim sbGroupmentCriterion As New StringBuilder("", 512)
        Dim sbSQL As New StringBuilder("", 2048)
        Dim rsTRS As Recordset = Nothing

        Dim strValDonneurDordre As String
        Dim strValEmetteurAgence As String
        Dim strValOstypePRLV As String
        Dim strValPaye As String
        Dim strValPayeur As String
        Dim strValDateExecution As String
        Dim strValDateValeur As String
        Dim strValDevise As String
        Dim strValMotif As String
        Dim strValNaturePrestation As String
        Dim strValSequence As String

        Dim strColDonneurDordre As String
        Dim strColEmetteurAgence As String
        Dim strColOstypePRLV As String
        Dim strColPaye As String
        Dim strColPayeur As String
        Dim strColDateExecution As String
        Dim strColDateValeur As String
        Dim strColDevise As String
        Dim strColMotif As String
        Dim strColNaturePrestation As String
        Dim strColSequence As String
        Dim strProfilSequence As String
        Dim strProfilUseSequence As String
        Dim blnFirstCreateRemise As Boolean = True
        Dim strGroupmentID As String
        Dim strIDTRS As String


        strGroupmentID = ""
        Try

            ' Mode, reason class and finality use "0" as their neutral value, matching what the
            ' loop assigns when those criteria are off or null.
            strValDonneurDordre = ""
            strValEmetteurAgence = ""
            strValOstypePRLV = "0"
            strValPaye = ""
            strValPayeur = ""
            strValDateExecution = ""
            strValDateValeur = ""
            strValDevise = ""
            strValMotif = "0"
            strValNaturePrestation = "0"
            strValSequence = ""

            ' As for transfers, each flag defaults to "NO" and only the exact text "YES" enables
            ' it.
            strProfilDonneurDOrdre = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamepresentation", "NO")
            strProfilEmetteurAgence = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamepresentationbranch", "NO")
            strProfilOstypePRLV = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsametype", "NO")
            strProfilPaye = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamepayee", "NO")
            strProfilPayeur = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamecreditedaccount", "NO")
            strProfilDateValeur = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamevaluedate", "NO")
            strProfilDateExecution = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamematuritydate", "NO")
            GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prnewremittancedate", "NO")
            strProfilMotif = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsameproceduretype", "NO")
            strProfilNaturePrestation = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamefinality", "NO")
            strProfilDevise = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamecurrency", "NO")
            strProfilSequence = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamesequence", "NO")
            ' prusesequence defaults to "YES", so sequence grouping depends only on prsamesequence
            ' unless the profile sets prusesequence to something else.
            strProfilUseSequence = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prusesequence", "YES")

            ' Donneur d'ordre is checked first and needs no leading comma. The order of these
            ' checks is the ORDER BY precedence.
            If String.Compare(strProfilDonneurDOrdre, "YES") = 0 Then
                strColDonneurDordre = "VIR.DONORDRE"
                sbGroupmentCriterion.Append(strColDonneurDordre)
            End If

            If String.Compare(strProfilEmetteurAgence, "YES") = 0 Then
                strColEmetteurAgence = "VIR.PRESENTATION_AGENCE"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColEmetteurAgence)
            End If

            If String.Compare(strProfilOstypePRLV, "YES") = 0 Then
                strColOstypePRLV = "VIR.VIR_MODE"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColOstypePRLV)
            End If

            If String.Compare(strProfilPaye, "YES") = 0 Then
                strColPaye = "VIR.PAYE"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColPaye)
            End If

            If String.Compare(strProfilPayeur, "YES") = 0 Then
                strColPayeur = "VIR.ACCT_FROM"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColPayeur)
            End If

            ' The maturity-date flag sorts on VIR.OP_DATE and the value-date flag below sorts on
            ' VIR.VAL_DATE. The loop reads the same columns under the same flags, so sort and
            ' comparison agree.
            If String.Compare(strProfilDateExecution, "YES") = 0 Then
                strColDateValeur = "VIR.OP_DATE"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColDateValeur)
            End If


            If String.Compare(strProfilDateValeur, "YES") = 0 Then
                strColDateExecution = "VIR.VAL_DATE"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColDateExecution)
            End If

            If String.Compare(strProfilDevise, "YES") = 0 Then
                strColDevise = "VIR.CURRENCY_AMOUNT"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColDevise)
            End If

            If String.Compare(strProfilMotif, "YES") = 0 Then
                ' {fn length()} is the ODBC string-length escape. Sorting by reason length places
                ' all reasons of 17 characters or fewer before longer ones within the same other
                ' keys, which keeps the two reason classes next to each other.
                strColMotif = "{fn length(VIR.MOTIF)}" '' 0 : Ne pas creer de remise, 1 : creer une remise
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColMotif)
            End If

            If String.Compare(strProfilNaturePrestation, "YES") = 0 Then
                strColNaturePrestation = "VIR.FINALITY"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColNaturePrestation)
            End If

            ' Sequence is sorted on only when both sequence flags are YES, which is the same
            ' condition the loop uses to read SEQ.
            If String.Compare(strProfilSequence, "YES") = 0 AndAlso String.Compare(strProfilUseSequence, "YES") = 0 Then
                strColSequence = "SEQ"
                If sbGroupmentCriterion.Length > 0 Then sbGroupmentCriterion.Append(",")
                sbGroupmentCriterion.Append(strColSequence)
            End If

            sbSQL.Append(p_strSqlSortRemise)
            If sbGroupmentCriterion.Length <> 0 Then
                sbSQL.Append(" order by ")
                sbSQL.Append(sbGroupmentCriterion.ToString())
            End If

            p_oCmd.CommandText = sbSQL.ToString()

            sbSQL.Remove(0, sbSQL.Length)

            rsTRS = p_oCmd.Execute()
            While Not rsTRS.EOF
                strIDTRS = rsTRS.Fields("IDTRSVIR").Value.ToString()
                ' Text criteria are trimmed, and null ones become "" through DBNull's empty
                ' ToString, as in the transfer grouping.
                If String.Compare(strProfilDonneurDOrdre, "YES") = 0 Then
                    If rsTRS.Fields("DONORDRE").Value Is Nothing Then
                        strColDonneurDordre = ""
                    Else
                        strColDonneurDordre = rsTRS.Fields("DONORDRE").Value.ToString().Trim
                    End If
                Else
                    strColDonneurDordre = ""
                    strValDonneurDordre = ""
                End If

                If String.Compare(strProfilEmetteurAgence, "YES") = 0 Then
                    If rsTRS.Fields("PRESENTATION_AGENCE").Value Is Nothing Then
                        strColEmetteurAgence = ""
                    Else
                        strColEmetteurAgence = rsTRS.Fields("PRESENTATION_AGENCE").Value.ToString().Trim
                    End If
                Else
                    strColEmetteurAgence = ""
                    strValEmetteurAgence = ""
                End If

                If String.Compare(strProfilOstypePRLV, "YES") = 0 Then
                    ' Mode is checked for DBNull explicitly because CInt cannot convert DBNull.
                    ' Converting through CInt gives one canonical text per number, so values that
                    ' are numerically equal compare as equal.
                    If rsTRS.Fields("VIR_MODE").Value Is Nothing OrElse IsDBNull(rsTRS.Fields("VIR_MODE").Value) Then
                        strColOstypePRLV = "0"
                    Else
                        strColOstypePRLV = CInt(rsTRS.Fields("VIR_MODE").Value).ToString()
                    End If
                Else
                    strColOstypePRLV = "0"
                    strValOstypePRLV = "0"
                End If

                If String.Compare(strProfilPaye, "YES") = 0 Then
                    If rsTRS.Fields("PAYE").Value Is Nothing Then
                        strColPaye = ""
                    Else
                        strColPaye = rsTRS.Fields("PAYE").Value.ToString().Trim
                    End If
                Else
                    strColPaye = ""
                    strValPaye = ""
                End If

                If String.Compare(strProfilPayeur, "YES") = 0 Then
                    If rsTRS.Fields("ACCT_FROM").Value Is Nothing Then
                        strColPayeur = ""
                    Else
                        strColPayeur = rsTRS.Fields("ACCT_FROM").Value.ToString().Trim
                    End If
                Else
                    strColPayeur = ""
                    strValPayeur = ""
                End If

                If String.Compare(strProfilDateValeur, "YES") = 0 Then
                    If rsTRS.Fields("VAL_DATE").Value Is Nothing Then
                        strColDateValeur = ""
                    Else
                        strColDateValeur = rsTRS.Fields("VAL_DATE").Value.ToString()
                    End If
                Else
                    strColDateValeur = ""
                    strValDateValeur = ""
                End If

                If String.Compare(strProfilDateExecution, "YES") = 0 Then
                    If rsTRS.Fields("OP_DATE").Value Is Nothing Then
                        strColDateExecution = ""
                    Else
                        strColDateExecution = rsTRS.Fields("OP_DATE").Value.ToString()
                    End If
                Else
                    strColDateExecution = ""
                    strValDateExecution = ""
                End If

                If String.Compare(strProfilDevise, "YES") = 0 Then
                    If rsTRS.Fields("CURRENCY_AMOUNT").Value Is Nothing Then
                        strColDevise = ""
                    Else
                        strColDevise = rsTRS.Fields("CURRENCY_AMOUNT").Value.ToString().Trim
                    End If
                Else
                    strColDevise = ""
                    strValDevise = ""
                End If

                If String.Compare(strProfilMotif, "YES") = 0 Then
                    strColMotif = "0"
                    If Not rsTRS.Fields("MOTIF").Value Is Nothing Then
                        ' The reason key is "1" when MOTIF has more than 17 characters and "0"
                        ' otherwise, including null. For example, reasons of length 5, 12 and 20
                        ' give keys 0, 0, 1, so two remittances open.
                        If rsTRS.Fields("MOTIF").Value.ToString.Length > 17 Then
                            strColMotif = "1" '' VP 159292  RG_PA_065
                        End If
                    End If
                Else
                    strColMotif = "0"
                    strValMotif = "0"
                End If

                If String.Compare(strProfilNaturePrestation, "YES") = 0 Then
                    ' Finality uses the same DBNull guard and CInt normalisation as mode, and
                    ' defaults to "0".
                    If rsTRS.Fields("FINALITY").Value Is Nothing OrElse IsDBNull(rsTRS.Fields("FINALITY").Value) Then
                        strColNaturePrestation = "0"
                    Else
                        strColNaturePrestation = CInt(rsTRS.Fields("FINALITY").Value).ToString()
                    End If
                Else
                    strColNaturePrestation = "0"
                    strValNaturePrestation = "0"
                End If

                ' SEQ is read only when both sequence flags are YES. Otherwise both sides are
                ' forced to "" so the sequence never splits a remittance.
                If String.Compare(strProfilSequence, "YES") = 0 Then
                    If String.Compare(strProfilUseSequence, "YES") = 0 Then
                        If rsTRS.Fields("SEQ").Value Is Nothing Then
                            strColSequence = ""
                        Else
                            strColSequence = rsTRS.Fields("SEQ").Value.ToString()
                        End If
                    Else
                        strColSequence = ""
                        strValSequence = ""
                    End If
                Else
                    strColSequence = ""
                    strValSequence = ""
                End If


                ' Uses Or instead of OrElse. Every operand is a plain string comparison with no
                ' side effects, so the result is the same, but all operands are evaluated.
                If ((strColEmetteurAgence <> strValEmetteurAgence) Or (strColDonneurDordre <> strValDonneurDordre) Or
                  (strColOstypePRLV <> strValOstypePRLV) Or (strColPaye <> strValPaye) Or (strColPayeur <> strValPayeur) Or
                  (strColDateValeur <> strValDateValeur) Or
                  (strColDateExecution <> strValDateExecution) Or (strColDevise <> strValDevise) Or (strColMotif <> strValMotif) Or
                  (strColNaturePrestation <> strValNaturePrestation) Or
                  (strColSequence <> strValSequence)) Then
                    blnFirstCreateRemise = True
                End If
                rsTRS.MoveNext()

                If blnFirstCreateRemise Then
                    ' Opens a direct-debit remittance with type "6" and "2", and passes empty
                    ' strings for the three last arguments, which the transfer grouping fills.
                    m_GetRemiseID(p_oCmd, strGroupmentID, "6", "2", "", "", "")
                    blnFirstCreateRemise = False
                    strValEmetteurAgence = strColEmetteurAgence
                    strValDonneurDordre = strColDonneurDordre
                    strValOstypePRLV = strColOstypePRLV
                    strValPaye = strColPaye
                    strValPayeur = strColPayeur
                    strValDateValeur = strColDateValeur
                    strValDateExecution = strColDateExecution
                    strValDevise = strColDevise
                    strValMotif = strColMotif
                    strValNaturePrestation = strColNaturePrestation
                    strValSequence = strColSequence
                    p_iCompteurRemise = p_iCompteurRemise + 1
                End If

                sbSQL.Append("update VIR set STATUS=6,STATUS_DATE={fn now()},IDREMISE=") ' STATUS_DATE={fn now()}  juste pour SQL Server( voir spec oracle)
                sbSQL.Append(strGroupmentID)
                sbSQL.Append(",STATUS_VUNAME='")
                sbSQL.Append(If(User_Name, "").Replace("'", "''"))
                sbSQL.Append("',STATUS_FULLVUNAME=N'")
                sbSQL.Append(FullUser_Name.Replace("'", "''"))
                sbSQL.Append("' where VPNAME='")
                sbSQL.Append(If(Entity_Name, "").Replace("'", "''"))
                ' Restricts the update to direct debits (VIR_TYPE=6) of the current entity. The
                ' SET part is the same as for transfers.
                sbSQL.Append("' and VIR_TYPE=6 and IDTRSVIR=")
                sbSQL.Append(strIDTRS)


                p_oCmd.CommandText = sbSQL.ToString()

                sbSQL.Remove(0, sbSQL.Length)
                p_oCmd.Execute()

                Me.UpdateTableStatus(p_oCmd, strIDTRS, "6", User_Name, FullUser_Name, "", "", "", "", "", "STATUS_VIR", "")

                ' The report line uses the "prelev" layout instead of "vint".
                m_DisplayListe("prelev", p_oCmd, strIDTRS, p_oRptFile)
            End While
            rsTRS.Close()
            rsTRS = Nothing

        Catch excep As Exception
            sbGroupmentCriterion = Nothing
            sbSQL = Nothing

            FreeDbContext(rsTRS, Nothing, Nothing, 0)

            If WriteStackTrace = False Then
                WriteStackTrace = True
                ' Direct-debit grouping failures use code [11018] and follow the same first-time
                ' stack-trace rule through WriteStackTrace.
                RaiseComException("[11018]" & excep.Message & "<!--" & excep.StackTrace & "-->")
            Else
                RaiseComException("[11018]" & excep.Message)
            End If

        End Try
    End Sub
    ' </COMPATIBILITE MANCOMM_R2_2_0>

End Class
