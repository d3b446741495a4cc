' Groups VIR rows into remises at a second level, stamps each row with its remise ID and status 6,
' and writes each row to the report stream. The VTS and VDOM routines read YES/NO profile
' switches, sort the caller's query by the enabled columns so rows that share those values come
' out next to each other, and ask m_GetRemiseID for a new remise only when a row's enabled values
' differ from those of the row that opened the current remise. The unitary VDOM routine skips the
' switches and gives each row a remise of its own. All three follow the same steps for each row:
' UPDATE VIR, then UpdateTableStatus, then m_DisplayListe. Each adds one to the caller's ByRef
' counter per new remise ID. On any exception, each releases its recordset and re-raises through
' RaiseComException with its own numeric code.
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Imports Sage.Eb.Sync.Data
Imports System.Collections.Generic
Imports System.Linq

Imports ADODB

Partial Public Class ImplCONSTITUTE
    Inherits BASE


    '---------------------------------------------------------------------------
    ' Regroupement 2ème niveau
    ' VTS et VDOM
    '---------------------------------------------------------------------------
    Private Sub m_MakeSecondLevelGroupmentVts(ByRef p_oCmd As ADODB.Command, _
                                              ByVal p_strProfilName As String, _
                                              ByVal p_strSqlSortRemise As String, _
                                              ByRef p_iCompteurRemise As Integer, _
                                              ByRef p_oRptFile As StreamWriter)

        ' Profile switches, one per column that can split a VTS remise. Only the exact string
        ' "YES" enables a switch; anything else, including the "NO" default, leaves that column
        ' out of both the sort and the comparison.
        Dim strVtSameAgency As String
        Dim strVtSameApplicant As String
        Dim strVtSamePayor As String
        Dim strVtSameDebitedAccount As String
        Dim strVtSameValueDate As String
        Dim strVtSameExecutionDate As String
        Dim strVtSameCurrency As String
        Dim strVtSamePriority As String
        Dim strVtSameFinality As String
        Dim strVtSameFeesimputation As String
        ' Holds the comma-separated ORDER BY column list, built only from the enabled switches.
        Dim strBuffer As New System.Text.StringBuilder("", 512)

        ' Reused for both the sort query and each per-row UPDATE. It is emptied after every use so
        ' that one statement never carries text from the one before.
        Dim strSqlSort As New System.Text.StringBuilder("", 2048)
        Dim rs As Recordset = Nothing

        ' Values of the row that opened the current remise. A new remise starts when any enabled
        ' current value differs from these.
        Dim strPrevAgence As String
        Dim strPrevDonOrdre As String
        Dim strPrevPayeur As String
        Dim strPrevCompte As String
        Dim strPrevValueDate As String
        Dim strPrevExecutionDate As String
        Dim dPrevAmount As String
        Dim iPrevExecPriority As String
        Dim iPrevFinality As String
        Dim strPrevFeesImputation As String

        Dim strAgence As String
        Dim strDonOrdre As String
        Dim strPayeur As String
        Dim strCompte As String
        Dim strValueDate As String
        Dim strExecutionDate As String
        Dim dAmount As String
        Dim iExecPriority As String
        Dim iFinality As String
        Dim strFeesImputation As String
        Dim strIdOpe As String

        ' Starts True so that the first row always opens a remise, even when no switch is enabled
        ' and every compared value is "".
        Dim bIsLevelGroupmentChange As Boolean = True
        ' Filled by m_GetRemiseID, which is the only call that changes it. Every row up to the
        ' next group boundary is stamped with the same value.
        Dim strTmpIdRemise As String = ""
        Try

            strPrevAgence = ""
            strPrevDonOrdre = ""
            strPrevPayeur = ""
            strPrevCompte = ""
            strPrevValueDate = ""
            strPrevExecutionDate = ""
            dPrevAmount = ""
            iPrevExecPriority = ""
            ' Finality defaults to "0" rather than "" because a disabled finality switch sets both
            ' current and previous values to "0". Keeping them equal stops finality from ever
            ' forcing a new remise in that case.
            iPrevFinality = "0"
            strPrevFeesImputation = ""

            ' Each lookup falls back to "NO" when the profile has no entry, so a missing setting
            ' disables grouping on that column.
            strVtSameAgency = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsameagencyfordebitedaccount", "NO")
            strVtSameApplicant = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsameapplicant", "NO")
            strVtSamePayor = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamepayor", "NO")
            strVtSameDebitedAccount = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamedebitedaccount", "NO")
            strVtSameValueDate = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamevaluedate", "NO")
            strVtSameExecutionDate = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsameexecutiondate", "NO")
            strVtSameCurrency = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamecurrency", "NO")
            strVtSamePriority = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamepriority", "NO")
            strVtSameFinality = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamefinality", "NO")
            strVtSameFeesimputation = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamefeesimputation", "NO")

            ' String.Compare with two arguments is case-sensitive, so "yes" or "Yes" does not
            ' enable the switch.
            If String.Compare(strVtSameAgency, "YES") = 0 Then

                ' The agency column is qualified with the alias c1, so the caller's query in
                ' p_strSqlSortRemise must define c1 whenever this switch can be YES.
                strBuffer.Append("c1.CODEAGENCE")

            End If

            If String.Compare(strVtSameApplicant, "YES") = 0 Then

                ' A comma is added only if a column is already present, so the list never starts
                ' with a separator. For example, with only payor and account enabled, the list is
                ' "VIR.PAYEUR,VIR.ACCT_FROM".
                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.DONORDRE")

            End If

            If String.Compare(strVtSamePayor, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.PAYEUR")

            End If

            If String.Compare(strVtSameDebitedAccount, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.ACCT_FROM")

            End If

            ' In the sort, execution date comes before value date. This is not the order in which
            ' the switches are read. Only adjacency matters for grouping, so the column order
            ' changes which groups come first, not which rows share a remise.
            If String.Compare(strVtSameExecutionDate, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.OP_DATE")

            End If

            If String.Compare(strVtSameValueDate, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.VAL_DATE")

            End If

            If String.Compare(strVtSameCurrency, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.CURRENCY_AMOUNT")

            End If

            If String.Compare(strVtSameFinality, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.FINALITY")

            End If

            If String.Compare(strVtSamePriority, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.EXECPRIORIT")

            End If

            If String.Compare(strVtSameFeesimputation, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.IMP_FRAIS")

            End If

            ' The base query is used as given and an ORDER BY is appended to it. It must therefore
            ' end where an ORDER BY can follow, must not carry its own ORDER BY, and must return
            ' IDTRSVIR plus every column whose switch is YES.
            strSqlSort.Append(p_strSqlSortRemise)

            ' With no switch enabled, no ORDER BY is added. Every compared value is then "", so
            ' only the first row opens a remise and all rows share one remise ID.
            If strBuffer.Length <> 0 Then

                strSqlSort.Append(" order by ")
                strSqlSort.Append(strBuffer.ToString)

            End If

            p_oCmd.CommandText = strSqlSort.ToString
            ' Emptied right after the command text is set, so the same builder can hold the UPDATE
            ' for each row inside the loop.
            strSqlSort.Remove(0, strSqlSort.Length)

            rs = p_oCmd.Execute

            ' An empty result skips the loop entirely. No remise ID is requested and the counter
            ' stays unchanged.
            While (Not rs.EOF)
                ' Id Transaction
                strIdOpe = rs.Fields("IDTRSVIR").Value.ToString

                If String.Compare(strVtSameAgency, "YES") = 0 Then

                    ' A database NULL comes back as DBNull, not Nothing. DBNull.ToString gives "",
                    ' so NULL and an empty value both compare as "".
                    If rs.Fields("CODEAGENCE").Value Is Nothing Then

                        strAgence = ""

                    Else

                        strAgence = rs.Fields("CODEAGENCE").Value.ToString.Trim()

                    End If

                Else

                    ' When the switch is off, both the current and previous values are forced to
                    ' "", so this column can never trigger a new remise.
                    strAgence = ""
                    strPrevAgence = ""

                End If

                If String.Compare(strVtSameApplicant, "YES") = 0 Then

                    If rs.Fields("DONORDRE").Value Is Nothing Then

                        strDonOrdre = ""

                    Else

                        strDonOrdre = rs.Fields("DONORDRE").Value.ToString.Trim()

                    End If

                Else

                    strDonOrdre = ""
                    strPrevDonOrdre = ""

                End If

                If String.Compare(strVtSamePayor, "YES") = 0 Then

                    If rs.Fields("PAYEUR").Value Is Nothing Then

                        strPayeur = ""

                    Else

                        strPayeur = rs.Fields("PAYEUR").Value.ToString.Trim()

                    End If

                Else

                    strPayeur = ""
                    strPrevPayeur = ""

                End If

                If String.Compare(strVtSameDebitedAccount, "YES") = 0 Then

                    If rs.Fields("ACCT_FROM").Value Is Nothing Then

                        strCompte = ""

                    Else

                        strCompte = rs.Fields("ACCT_FROM").Value.ToString.Trim()

                    End If

                Else

                    strCompte = ""
                    strPrevCompte = ""

                End If

                If String.Compare(strVtSameValueDate, "YES") = 0 Then

                    If rs.Fields("VAL_DATE").Value Is Nothing Then

                        strValueDate = ""

                    Else

                        ' Dates are compared as their default ToString text, not trimmed. Two rows
                        ' split only if that text differs.
                        strValueDate = rs.Fields("VAL_DATE").Value.ToString

                    End If

                Else

                    strValueDate = ""
                    strPrevValueDate = ""

                End If

                If String.Compare(strVtSameExecutionDate, "YES") = 0 Then

                    If rs.Fields("OP_DATE").Value Is Nothing Then

                        strExecutionDate = ""

                    Else

                        strExecutionDate = rs.Fields("OP_DATE").Value.ToString

                    End If

                Else

                    strExecutionDate = ""
                    strPrevExecutionDate = ""

                End If

                If String.Compare(strVtSameCurrency, "YES") = 0 Then

                    If rs.Fields("CURRENCY_AMOUNT").Value Is Nothing Then

                        dAmount = ""

                    Else

                        dAmount = rs.Fields("CURRENCY_AMOUNT").Value.ToString.Trim()

                    End If

                Else

                    dAmount = ""
                    dPrevAmount = ""

                End If

                If String.Compare(strVtSameFinality, "YES") = 0 Then

                    ' FINALITY also checks IsDBNull because CInt would throw on DBNull. A NULL
                    ' finality becomes "", which differs from the initial "0" and so counts as a
                    ' change.
                    If rs.Fields("FINALITY").Value Is Nothing OrElse IsDBNull(rs.Fields("FINALITY").Value) Then

                        iFinality = ""

                    Else

                        ' Converting through CInt makes values that differ only in numeric
                        ' formatting compare equal as integer text.
                        iFinality = CInt(rs.Fields("FINALITY").Value).ToString

                    End If

                Else

                    iFinality = "0"
                    iPrevFinality = "0"

                End If

                If String.Compare(strVtSamePriority, "YES") = 0 Then

                    If rs.Fields("EXECPRIORIT").Value Is Nothing Then

                        iExecPriority = ""

                    Else

                        iExecPriority = rs.Fields("EXECPRIORIT").Value.ToString

                    End If

                Else

                    iExecPriority = ""
                    iPrevExecPriority = ""

                End If

                If String.Compare(strVtSameFeesimputation, "YES") = 0 Then

                    If rs.Fields("IMP_FRAIS").Value Is Nothing Then

                        strFeesImputation = ""

                    Else

                        strFeesImputation = rs.Fields("IMP_FRAIS").Value.ToString.Trim()

                    End If

                Else

                    strFeesImputation = ""
                    strPrevFeesImputation = ""

                End If

                ' The rows are sorted on the enabled columns, so comparing each row with the
                ' values stored when the current remise opened is enough to find every boundary.
                ' Equal tuples are always adjacent. Each disabled column holds the same constant
                ' on both sides, so it never counts.
                If strAgence <> strPrevAgence Or strDonOrdre <> strPrevDonOrdre Or strPayeur <> strPrevPayeur Or strCompte <> strPrevCompte Or strValueDate <> strPrevValueDate Or strExecutionDate <> strPrevExecutionDate Or dAmount <> dPrevAmount Or iFinality <> iPrevFinality Or iExecPriority <> iPrevExecPriority Or strFeesImputation <> strPrevFeesImputation Then

                    bIsLevelGroupmentChange = True

                End If

                ' All the values this iteration needs are already in local variables, so the
                ' cursor can advance before p_oCmd is reused for the remise lookup and the UPDATE.
                rs.MoveNext()

                ' Example with only the payor switch on and sorted payors A, A, B: row 1 opens a
                ' remise because the flag starts True, row 2 keeps it, and row 3 opens a second
                ' one. The counter rises by 2 and rows 1–2 share one ID.
                If bIsLevelGroupmentChange = True Then

                    ' on met à jour le niveau de regroupement donc on met à jour
                    ' le numero de la remise
                    m_GetRemiseID(p_oCmd, strTmpIdRemise, "1", "2", "", "", "")

                    bIsLevelGroupmentChange = False
                    ' The new baseline is stored only when a remise opens, so later rows are
                    ' compared with the row that started the group.
                    strPrevAgence = strAgence
                    strPrevDonOrdre = strDonOrdre
                    strPrevPayeur = strPayeur
                    strPrevCompte = strCompte
                    strPrevValueDate = strValueDate
                    strPrevExecutionDate = strExecutionDate
                    dPrevAmount = dAmount
                    iPrevFinality = iFinality
                    iPrevExecPriority = iExecPriority
                    strPrevFeesImputation = strFeesImputation
                    ' Counts remises, not rows. Because the counter is ByRef, the caller's running
                    ' total keeps growing across calls.
                    p_iCompteurRemise = p_iCompteurRemise + 1

                End If

                ' Sets status 6 and the remise ID on this one row, and records the time using the
                ' ODBC {fn now()} escape. IDREMISE and IDTRSVIR are written without quotes, so
                ' they go into the SQL as bare values.
                strSqlSort.Append("update VIR set STATUS=6,STATUS_DATE={fn now()},IDREMISE=")
                strSqlSort.Append(strTmpIdRemise)
                strSqlSort.Append(",STATUS_VUNAME='")
                ' Single quotes are doubled so each text value stays inside its SQL string
                ' literal. A Nothing user or entity name becomes "" here.
                strSqlSort.Append(If(User_Name, "").Replace("'", "''"))
                strSqlSort.Append("',STATUS_FULLVUNAME=N'")
                ' The full user name goes into an N'' literal, so it is stored as Unicode text.
                strSqlSort.Append(FullUser_Name.Replace("'", "''"))
                strSqlSort.Append("' where VPNAME='")
                ' VPNAME and VIR_TYPE=1 limit the UPDATE to this entity's VTS rows, even if the
                ' same IDTRSVIR exists elsewhere.
                strSqlSort.Append(If(Entity_Name, "").Replace("'", "''"))
                strSqlSort.Append("' and VIR_TYPE=1 and IDTRSVIR=")
                strSqlSort.Append(strIdOpe)

                p_oCmd.CommandText = strSqlSort.ToString()
                strSqlSort.Remove(0, strSqlSort.Length)
                p_oCmd.Execute()

                ' Records status "6" in the STATUS_VIR status table, matching the STATUS value
                ' just written to VIR.
                UpdateTableStatus(p_oCmd, _
                                  strIdOpe, _
                                  "6", _
                                  User_Name, _
                                  FullUser_Name, _
                                  "", _
                                  "", _
                                  "", _
                                  "", _
                                  "", _
                                  "STATUS_VIR", _
                                  "")

                ' Writes this row to the report under the "vts" heading, in the same order the
                ' rows were sorted.
                m_DisplayListe("vts", p_oCmd, strIdOpe, p_oRptFile)

            End While

            ' Reached only when every row succeeded. The catch block releases the recordset on
            ' failure instead.
            rs.Close()
            rs = Nothing
            strBuffer = Nothing
            strSqlSort = Nothing

        Catch ex As Exception

            ' Libere la memoire
            strBuffer = Nothing
            ' UPDATEs already executed for earlier rows stay applied. This method does not undo
            ' them.
            strSqlSort = Nothing

            '
            ' 3 - Libère tous les objets
            FreeDbContext(rs, _
                          Nothing, _
                          Nothing, _
                          0)

            ' Only the first error raised while WriteStackTrace is False carries the stack trace,
            ' placed inside <!-- -->. Setting the flag means later errors send only the code 11014
            ' and the message.
            If WriteStackTrace = False Then WriteStackTrace = True : RaiseComException("[" & CStr(11014) & "]" & ex.Message & "<!--" & ex.StackTrace & "-->") Else RaiseComException("[" & CStr(11014) & "]" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' VDOM version of the VTS grouping. It uses the Vd* profile keys, an extra RTGS switch, the
    ''' CPTE alias for agency, VIR_TYPE=2 rows and the "vdom" report heading. Otherwise it follows
    ''' the same sort, compare and stamp sequence.
    ''' </summary>
    Private Sub m_MakeSecondLevelGroupmentVdom(ByRef p_oCmd As ADODB.Command, _
                                               ByVal p_strProfilName As String, _
                                               ByVal p_strSqlSortRemise As String, _
                                               ByRef p_iCompteurRemise As Integer, _
                                               ByRef p_oRptFile As StreamWriter)

        Dim strVdSameAgency As String
        Dim strVdSameApplicant As String
        Dim strVdSamePayor As String
        Dim strVdSameDebitedAccount As String
        Dim strVdSameValueDate As String
        Dim strVdSameExecutionDate As String
        Dim strVdSameCurrency As String
        Dim strVdSameFinality As String
        Dim strVdSamePriority As String
        ' Column switch specific to this routine. It sorts and splits on VIR.EXECRTGS.
        Dim strVdSameRtgs As String
        Dim strVdSameFeesimputation As String
        Dim strBuffer As New System.Text.StringBuilder("", 512)

        Dim strSqlSort As New System.Text.StringBuilder("", 2048)
        Dim rs As Recordset = Nothing

        Dim strPrevAgence As String
        Dim strPrevDonOrdre As String
        Dim strPrevPayeur As String
        Dim strPrevCompte As String
        Dim strPrevValueDate As String
        Dim strPrevExecutionDate As String
        Dim strPrevCurrency As String
        Dim strPrevFinality As String
        Dim strPrevExecpriorit As String
        Dim strPrevExecRtgs As String
        Dim strPrevFeesImputation As String

        Dim strAgence As String
        Dim strDonOrdre As String
        Dim strPayeur As String
        Dim strCompte As String
        Dim strValueDate As String
        Dim strExecutionDate As String
        Dim strCurrency As String
        Dim strFinality As String
        Dim strExecpriorit As String
        Dim strExecRtgs As String
        Dim strFeesImputation As String
        Dim strIdOpe As String

        Dim bIsLevelGroupmentChange As Boolean = True
        Dim strTmpIdRemise As String = ""

        Try

            strPrevAgence = ""
            strPrevDonOrdre = ""
            strPrevPayeur = ""
            strPrevCompte = ""
            strPrevValueDate = ""
            strPrevExecutionDate = ""
            strPrevCurrency = ""
            ' Finality starts at "0" for the same reason as in the VTS routine: a disabled switch
            ' then leaves current and previous equal.
            strPrevFinality = "0"
            strPrevExecpriorit = ""
            strPrevExecRtgs = ""
            strPrevFeesImputation = ""

            ' Each missing profile entry defaults to "NO", which leaves that column out of sorting
            ' and grouping.
            strVdSameAgency = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsameagencyfordebitedaccount", "NO")
            strVdSameApplicant = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsameapplicant", "NO")
            strVdSamePayor = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamepayor", "NO")
            strVdSameDebitedAccount = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamedebitedaccount", "NO")
            strVdSameValueDate = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamevaluedate", "NO")
            strVdSameExecutionDate = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsameexecutiondate", "NO")
            strVdSameCurrency = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamecurrency", "NO")
            strVdSameFinality = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamefinality", "NO")
            strVdSamePriority = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamepriority", "NO")
            strVdSameRtgs = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamertgs", "NO")
            strVdSameFeesimputation = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamefeesimputation", "NO")

            If String.Compare(strVdSameAgency, "YES") = 0 Then

                ' Agency comes from the CPTE alias here, so the caller's VDOM query must define
                ' CPTE whenever this switch can be YES.
                strBuffer.Append("CPTE.CODEAGENCE")

            End If

            If String.Compare(strVdSameApplicant, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.DONORDRE")

            End If

            If String.Compare(strVdSamePayor, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.PAYEUR")

            End If

            If String.Compare(strVdSameDebitedAccount, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.ACCT_FROM")

            End If

            If String.Compare(strVdSameExecutionDate, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.OP_DATE")

            End If

            If String.Compare(strVdSameValueDate, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.VAL_DATE")

            End If

            If String.Compare(strVdSameCurrency, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.CURRENCY_AMOUNT")

            End If

            If String.Compare(strVdSameFinality, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.FINALITY")

            End If

            If String.Compare(strVdSamePriority, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.EXECPRIORIT")

            End If

            If String.Compare(strVdSameRtgs, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                ' The RTGS column comes after priority and before fees in the sort. Only adjacency
                ' of equal values matters for grouping.
                strBuffer.Append("VIR.EXECRTGS")

            End If

            If String.Compare(strVdSameFeesimputation, "YES") = 0 Then

                If strBuffer.Length > 0 Then

                    strBuffer.Append(",")

                End If

                strBuffer.Append("VIR.IMP_FRAIS")

            End If

            ' The caller's query must leave room for an appended ORDER BY and must return IDTRSVIR
            ' plus each column whose switch is YES.
            strSqlSort.Append(p_strSqlSortRemise)

            If strBuffer.Length <> 0 Then

                strSqlSort.Append(" order by ")
                strSqlSort.Append(strBuffer.ToString)

            End If

            p_oCmd.CommandText = strSqlSort.ToString
            strSqlSort.Remove(0, strSqlSort.Length)

            rs = p_oCmd.Execute

            ' No rows means no remise is requested and the counter stays unchanged.
            While (Not rs.EOF)

                ' Id Transaction
                strIdOpe = rs.Fields("IDTRSVIR").Value.ToString

                If String.Compare(strVdSameAgency, "YES") = 0 Then

                    If rs.Fields("CODEAGENCE").Value Is Nothing Then

                        strAgence = ""

                    Else

                        strAgence = rs.Fields("CODEAGENCE").Value.ToString.Trim()

                    End If

                Else

                    ' A disabled column holds "" on both sides, so it never causes a split.
                    strAgence = ""
                    strPrevAgence = ""

                End If

                If String.Compare(strVdSameApplicant, "YES") = 0 Then

                    If rs.Fields("DONORDRE").Value Is Nothing Then

                        strDonOrdre = ""

                    Else

                        strDonOrdre = rs.Fields("DONORDRE").Value.ToString.Trim()

                    End If

                Else

                    strDonOrdre = ""
                    strPrevDonOrdre = ""

                End If

                If String.Compare(strVdSamePayor, "YES") = 0 Then

                    If rs.Fields("PAYEUR").Value Is Nothing Then

                        strPayeur = ""

                    Else

                        strPayeur = rs.Fields("PAYEUR").Value.ToString.Trim()

                    End If

                Else

                    strPayeur = ""
                    strPrevPayeur = ""

                End If

                If String.Compare(strVdSameDebitedAccount, "YES") = 0 Then

                    If rs.Fields("ACCT_FROM").Value Is Nothing Then

                        strCompte = ""

                    Else

                        strCompte = rs.Fields("ACCT_FROM").Value.ToString.Trim()

                    End If

                Else

                    strCompte = ""
                    strPrevCompte = ""

                End If

                If String.Compare(strVdSameValueDate, "YES") = 0 Then

                    If rs.Fields("VAL_DATE").Value Is Nothing Then

                        strValueDate = ""

                    Else

                        strValueDate = rs.Fields("VAL_DATE").Value.ToString

                    End If

                Else

                    strValueDate = ""
                    strPrevValueDate = ""

                End If

                If String.Compare(strVdSameExecutionDate, "YES") = 0 Then

                    If rs.Fields("OP_DATE").Value Is Nothing Then

                        strExecutionDate = ""

                    Else

                        strExecutionDate = rs.Fields("OP_DATE").Value.ToString

                    End If

                Else

                    strExecutionDate = ""
                    strPrevExecutionDate = ""

                End If

                If String.Compare(strVdSameCurrency, "YES") = 0 Then

                    If rs.Fields("CURRENCY_AMOUNT").Value Is Nothing Then

                        strCurrency = ""

                    Else

                        ' Currency is compared exactly as returned, without Trim. Text that
                        ' differs only in surrounding spaces would count as different.
                        strCurrency = rs.Fields("CURRENCY_AMOUNT").Value.ToString

                    End If

                Else

                    strCurrency = ""
                    strPrevCurrency = ""

                End If

                If String.Compare(strVdSameFinality, "YES") = 0 Then

                    ' IsDBNull guards the CInt conversion. A NULL finality becomes "" and so
                    ' differs from the initial "0".
                    If rs.Fields("FINALITY").Value Is Nothing OrElse IsDBNull(rs.Fields("FINALITY").Value) Then

                        strFinality = ""

                    Else

                        strFinality = CInt(rs.Fields("FINALITY").Value).ToString

                    End If

                Else

                    strFinality = "0"
                    strPrevFinality = "0"

                End If

                If String.Compare(strVdSamePriority, "YES") = 0 Then

                    If rs.Fields("EXECPRIORIT") Is Nothing Then

                        strExecpriorit = ""

                    Else

                        strExecpriorit = rs.Fields("EXECPRIORIT").Value.ToString

                    End If

                Else

                    strExecpriorit = ""
                    strPrevExecpriorit = ""

                End If

                If String.Compare(strVdSameRtgs, "YES") = 0 Then

                    If rs.Fields("EXECRTGS") Is Nothing Then

                        strExecRtgs = ""

                    Else

                        strExecRtgs = rs.Fields("EXECRTGS").Value.ToString

                    End If

                Else

                    strExecRtgs = ""
                    strPrevExecRtgs = ""

                End If

                If String.Compare(strVdSameFeesimputation, "YES") = 0 Then

                    If rs.Fields("IMP_FRAIS").Value Is Nothing Then

                        strFeesImputation = ""

                    Else

                        strFeesImputation = rs.Fields("IMP_FRAIS").Value.ToString.Trim()

                    End If

                Else

                    strFeesImputation = ""
                    strPrevFeesImputation = ""

                End If

                ' OrElse stops at the first differing column. The result is the same as testing
                ' every column, because the comparisons have no side effects.
                If strAgence <> strPrevAgence OrElse
                   strDonOrdre <> strPrevDonOrdre OrElse
                   strPayeur <> strPrevPayeur OrElse
                   strCompte <> strPrevCompte OrElse
                   strValueDate <> strPrevValueDate OrElse
                   strExecutionDate <> strPrevExecutionDate OrElse
                   strCurrency <> strPrevCurrency OrElse
                   strFinality <> strPrevFinality OrElse
                   strExecpriorit <> strPrevExecpriorit OrElse
                   strExecRtgs <> strPrevExecRtgs OrElse
                   strFeesImputation <> strPrevFeesImputation Then

                    bIsLevelGroupmentChange = True

                End If

                ' The current row's values are already held in locals, so the cursor moves on
                ' before p_oCmd runs the remise lookup and the UPDATE.
                rs.MoveNext()

                If bIsLevelGroupmentChange = True Then

                    ' The first argument "2" matches the VIR_TYPE=2 filter of the UPDATE below.
                    ' Every row up to the next boundary reuses the ID returned here.
                    m_GetRemiseID(p_oCmd, strTmpIdRemise, "2", "2", "", "", "")

                    bIsLevelGroupmentChange = False
                    strPrevAgence = strAgence
                    strPrevDonOrdre = strDonOrdre
                    strPrevPayeur = strPayeur
                    strPrevCompte = strCompte
                    strPrevValueDate = strValueDate
                    strPrevExecutionDate = strExecutionDate
                    strPrevCurrency = strCurrency
                    strPrevFinality = strFinality
                    strPrevExecpriorit = strExecpriorit
                    strPrevExecRtgs = strExecRtgs
                    strPrevFeesImputation = strFeesImputation
                    ' One increment per new remise. For example, sorted payors A, A, B with only
                    ' payor grouping add 2.
                    p_iCompteurRemise = p_iCompteurRemise + 1

                End If

                ' Marks the row with status 6 and its remise ID. The statement is limited to this
                ' entity's VIR_TYPE=2 rows.
                strSqlSort.Append("update VIR set STATUS=6,STATUS_DATE={fn now()},IDREMISE=")
                strSqlSort.Append(strTmpIdRemise)
                strSqlSort.Append(",STATUS_VUNAME='")
                ' Quotes are doubled to keep the names inside their SQL literals. Nothing becomes
                ' "" for the user and entity names.
                strSqlSort.Append(If(User_Name, "").Replace("'", "''"))
                strSqlSort.Append("',STATUS_FULLVUNAME=N'")
                strSqlSort.Append(FullUser_Name.Replace("'", "''"))
                strSqlSort.Append("' where VPNAME='")
                strSqlSort.Append(If(Entity_Name, "").Replace("'", "''"))
                strSqlSort.Append("' and VIR_TYPE=2 and IDTRSVIR=")
                strSqlSort.Append(strIdOpe)

                p_oCmd.CommandText = strSqlSort.ToString()
                strSqlSort.Remove(0, strSqlSort.Length)
                p_oCmd.Execute()

                ' Writes the same status "6" to STATUS_VIR so the status table matches VIR.
                UpdateTableStatus(p_oCmd, _
                                  strIdOpe, _
                                  "6", _
                                  User_Name, _
                                  FullUser_Name, _
                                  "", _
                                  "", _
                                  "", _
                                  "", _
                                  "", _
                                  "STATUS_VIR", _
                                  "")

                ' Adds the row to the report under "vdom", in sorted order.
                m_DisplayListe("vdom", p_oCmd, strIdOpe, p_oRptFile)

            End While

            rs.Close()
            rs = Nothing

            ' Libere la memoire
            strBuffer = Nothing
            strSqlSort = Nothing

        Catch ex As Exception

            strBuffer = Nothing
            strSqlSort = Nothing

            '
            ' 3 - Libère tous les objets
            FreeDbContext(rs, _
                          Nothing, _
                          Nothing, _
                          0)

            ' Uses code 11015. The stack trace goes out only while WriteStackTrace is still False,
            ' and this call then sets it to True.
            If WriteStackTrace = False Then WriteStackTrace = True : RaiseComException("[" & CStr(11015) & "]" & ex.Message & "<!--" & ex.StackTrace & "-->") Else RaiseComException("[" & CStr(11015) & "]" & ex.Message)
        End Try

    End Sub


    '---------------------------------------------------------------------------
    ' Regroupement 2ème niveau
    '    Unitaire pour les VDOM
    '---------------------------------------------------------------------------
    Private Sub m_MakeSecondLevelGroupmentUnitaryVdom(ByRef p_oCmd As ADODB.Command, _
                                                      ByVal p_strSqlSortRemise As String, _
                                                      ByRef p_iCompteurRemise As Integer, _
                                                      ByRef p_oRptFile As StreamWriter)
        ' Unitary mode has no profile switches and no sort: each row gets its own remise.
        Dim rs As Recordset = Nothing
        Dim strSqlSort As New System.Text.StringBuilder("", 1024)

        Try

            Dim strIdOpe As String
            Dim strTmpIdRemise As String = ""

            ' The caller's query runs exactly as given, so rows are handled in whatever order it
            ' returns them.
            p_oCmd.CommandText = p_strSqlSortRemise

            rs = p_oCmd.Execute

            While (Not rs.EOF)

                strIdOpe = rs.Fields("IDTRSVIR").Value.ToString

                ' Called for every row, so no two rows share a remise ID. As in the grouped VDOM
                ' routine, the first argument "2" matches VIR_TYPE=2.
                m_GetRemiseID(p_oCmd, strTmpIdRemise, "2", "2", "", "", "")

                ' Increases once per row, because each row is its own remise. Five rows add 5 to
                ' the caller's total.
                p_iCompteurRemise = p_iCompteurRemise + 1

                ' Same stamping as the grouped routines: status 6, timestamp, this row's remise
                ' ID, and names with their quotes doubled.
                strSqlSort.Append("update VIR set STATUS=6,STATUS_DATE={fn now()}, IDREMISE=")
                strSqlSort.Append(strTmpIdRemise)
                strSqlSort.Append(",STATUS_VUNAME='")
                strSqlSort.Append(If(User_Name, "").Replace("'", "''"))
                strSqlSort.Append("',STATUS_FULLVUNAME=N'")
                strSqlSort.Append(FullUser_Name.Replace("'", "''"))
                strSqlSort.Append("' where VPNAME='")
                strSqlSort.Append(If(Entity_Name, "").Replace("'", "''"))
                strSqlSort.Append("' and VIR_TYPE=2 and IDTRSVIR=")
                strSqlSort.Append(strIdOpe)


                p_oCmd.CommandText = strSqlSort.ToString

                ' Emptied before the next row's UPDATE is built.
                strSqlSort.Remove(0, strSqlSort.Length)

                p_oCmd.Execute()

                ' MAJ de la table des status pour les Vir
                '------------------------------------------
                UpdateTableStatus(p_oCmd, _
                                  strIdOpe, _
                                  "6", _
                                  User_Name, _
                                  FullUser_Name, _
                                  "", _
                                  "", _
                                  "", _
                                  "", _
                                  "", _
                                  "STATUS_VIR", _
                                  "")

                m_DisplayListe("vdom", p_oCmd, strIdOpe, p_oRptFile)

                ' Unlike the grouped routines, the cursor advances only after the row is fully
                ' processed. The row's ID was already copied into strIdOpe, so the order does not
                ' change what is written.
                rs.MoveNext()

            End While

            rs.Close()
            rs = Nothing

            ' Libere la memoire
            strSqlSort = Nothing

        Catch ex As Exception
            strSqlSort = Nothing

            '
            ' 3 - Libère tous les objets
            FreeDbContext(rs, _
                          Nothing, _
                          Nothing, _
                          0)

            ' Uses code 11016. The first error while WriteStackTrace is False includes the stack
            ' trace and sets the flag, so later errors carry only the message.
            If WriteStackTrace = False Then WriteStackTrace = True : RaiseComException("[" & CStr(11016) & "]" & ex.Message & "<!--" & ex.StackTrace & "-->") Else RaiseComException("[" & CStr(11016) & "]" & ex.Message)

        End Try

    End Sub

End Class
