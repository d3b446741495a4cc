' Applies one distribution rule to a batch of transfers held in a working table, giving a source
' account, and often an issuing bank, to rows that still sit on a transition account.
' LoadFromDatabase sets the rule and transfer types and fills the assignment list, and DoIt then
' picks one of nine strategies from m_RegleType. Seven strategies run two UPDATE statements per
' assignment: the first for rows whose bank is empty or a transition entity, the second for rows
' already on the assignment's bank. The pool and quota strategies instead read remaining targets
' into a local list and place rows one by one, largest converted amount first. A placed row gets
' REPARTI=1 and STATUS=666, so no later UPDATE touches it again, since every UPDATE filters on
' STATUS=12.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB


Public Class MyRPRegle

    ''' <summary>
    ''' Assignments of the rule, in the order LoadFromDatabase reads them. In the update-based
    ''' strategies the first assignment that matches a row wins, because the row leaves STATUS=12 as
    ''' soon as it is updated, so this order is the priority order.
    ''' </summary>
    Public m_Affectations() As MyRPRegleAffectation
    ''' <summary>
    ''' Highest valid index of m_Affectations, not a count: it is 2 for three assignments and -1 for
    ''' none, and in the -1 case every For 0 To m_iAffectations loop runs zero times.
    ''' </summary>
    Public m_iAffectations As Integer
    ''' <summary>
    ''' Transfer type written into every WHERE clause. When it is 6, the payer is matched on the
    ''' PAYE column instead of PAYEUR, and the beneficiary on BENEF_NAME instead of PAYE.
    ''' </summary>
    Public m_VirType As Integer
    ''' <summary>
    ''' Chooses the strategy in DoIt (1 to 9) and the extra ORDER BY columns in LoadFromDatabase;
    ''' any other value makes DoIt return True without running anything.
    ''' </summary>
    Public m_RegleType As Integer
    ''' <summary>
    ''' Only the value 1 makes VT_TEMP return the '#' form of the working table name.
    ''' </summary>
    Public m_Dsn_FiType As Integer

    ' pour le calcul
    Public Class PoolItemCalcul

        ''' <summary>
        ''' Amount still to be placed on this pool account, in the reference currency. It starts at
        ''' the target computed in DoParPool and drops by each row placed on the account, and it may
        ''' go below zero.
        ''' </summary>
        Public l_fAmountRef As Double
        ''' <summary>
        ''' Payer, bank and account are trimmed when loaded, so they compare equal to the trimmed
        ''' values read from the working table.
        ''' </summary>
        Public l_strPayeur As String
        Public l_strBanque As String
        Public l_strCpte As String

    End Class

    Public Class QuotaItemCalcul

        ''' <summary>
        ''' 0 makes this a count quota, where each placed row takes 1 off l_fToReach; any other
        ''' value makes it an amount quota, where each row takes off its converted amount.
        ''' </summary>
        Public l_iType As Integer
        ''' <summary>
        ''' Remaining quota. DoParQuotas loads only entries where it starts above zero, and it
        ''' places rows only on entries where it is still above zero.
        ''' </summary>
        Public l_fToReach As Double
        Public l_strPayeur As String
        Public l_strBanque As String
        Public l_strCpte As String
    End Class
    ' fin

    Public m_strError As String

    ''' <summary>
    ''' Stores only the table-name choice. The rule and transfer types that DoIt relies on are set
    ''' later by LoadFromDatabase.
    ''' </summary>
    Sub New(ByRef Dsn_FiType As Integer)
        m_Dsn_FiType = Dsn_FiType
    End Sub
    ''' <summary>
    ''' Name of the working table that every statement reads and updates. On SQL Server a name
    ''' starting with '#' is a temporary table private to the connection that created it, so that
    ''' same connection has to be passed to each method.
    ''' </summary>
    Function VT_TEMP() As String
        If m_Dsn_FiType = 1 Then
            VT_TEMP = "#VT_TEMP"
        Else
            VT_TEMP = "VT_TEMP"
        End If
    End Function


    Public Sub RaiseComException(ByVal p_strErrDesc As String)

        ' Every Do method's Catch calls this with a bracketed code, so after an error inside the
        ' Try the method never reaches its final assignment of True.
        Throw New ApplicationException(p_strErrDesc)

    End Sub

    Public Sub SetError(ByVal p_strErrDesc As String)

        ' Stores the message without throwing. It is used for data problems that make a method
        ' return False, and the caller reads m_strError to learn why.
        m_strError = p_strErrDesc

    End Sub

    ' double les apostrophes d'une valeur placée entre quotes dans une requête
    Private Shared Function SqlText(ByVal p_strValue As String) As String

        ' A Nothing value yields an empty literal instead of a NullReferenceException on Replace.
        If p_strValue Is Nothing Then
            SqlText = ""
        Else
            ' L'EST becomes L''EST, which SQL reads back as L'EST inside the surrounding quotes.
            SqlText = p_strValue.Replace("'", "''")
        End If

    End Function

    Public Function DoParCat(ByRef p_objConn As Connection,
                             ByVal p_iIDBATCH As Integer) As Boolean

        ' Rule type 1: for each assignment, moves batch rows whose payer and IDCAT match onto the
        ' assignment's account. The method returns True, or rethrows any database error with code
        ' 21101.
        Dim l_objCmd As Command
        Dim l_strSQL As String
        Dim l_i As Integer

        l_objCmd = New Command

        Try

            l_objCmd.ActiveConnection = p_objConn

            ' Assignments run in list order. A row changed by an earlier assignment is no longer
            ' STATUS=12, so later assignments skip it.
            For l_i = 0 To m_iAffectations

                ' First statement: rows whose issuing bank is empty or a transition entity receive
                ' both the assignment's account and its bank.
                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "',BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                End If

                l_strSQL = l_strSQL & " and IDCAT=" & m_Affectations(l_i).m_IDCat
                ' The correlated subquery equals BANKEMET only when that bank is an ENTITE flagged
                ' AS_TRANSITION=1. For any other bank the comparison fails, and the row is left to
                ' the second statement.
                l_strSQL = l_strSQL & " and (BANKEMET is null or BANKEMET = (SELECT VPNAME FROM ENTITE E WHERE E.VPNAME=" & VT_TEMP() & ".BANKEMET and E.AS_TRANSITION = 1))"
                ' Only rows whose current account is a CPTE flagged AS_TRANSITION_CPTE=1 are
                ' redistributed; rows already on an ordinary account are never touched.
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                ' Runs before the second statement. The rows it matched are already STATUS=666, so
                ' the second statement cannot reach them again.
                l_objCmd.Execute()

                ' Second statement: rows already on the assignment's bank, which need not be a
                ' transition entity, only receive the account, and BANKEMET is kept.
                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                End If

                l_strSQL = l_strSQL & " and IDCAT=" & m_Affectations(l_i).m_IDCat
                l_strSQL = l_strSQL & " and BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()
            Next l_i

            l_objCmd = Nothing

        Catch e As Exception

            l_objCmd = Nothing

            ' Rethrows with this method's code. Control leaves here, so True below is reached only
            ' when every statement has run.
            RaiseComException(" [ 21101 ] " & e.Message)

        End Try

        DoParCat = True

    End Function

    Public Function DoParDevise(ByRef p_objConn As Connection,
                                ByVal p_iIDBATCH As Integer) As Boolean
        ' Rule type 2: the same two-statement pattern as DoParCat, but it matches CURRENCY_AMOUNT
        ' against the assignment's ISO currency code instead of IDCAT. Errors are rethrown with
        ' code 21201.
        Dim l_objCmd As Command
        Dim l_strSQL As String
        Dim l_i As Integer

        l_objCmd = New Command

        Try

            l_objCmd.ActiveConnection = p_objConn

            For l_i = 0 To m_iAffectations

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "',BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                End If

                ' Compares the row's own currency code, so no rate lookup is needed here, unlike
                ' DoParMontant.
                l_strSQL = l_strSQL & " and CURRENCY_AMOUNT='" & SqlText(m_Affectations(l_i).m_ISODevise) & "'"
                l_strSQL = l_strSQL & " and (BANKEMET is null or BANKEMET = (SELECT VPNAME FROM ENTITE E WHERE E.VPNAME=" & VT_TEMP() & ".BANKEMET and E.AS_TRANSITION = 1))"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                End If

                l_strSQL = l_strSQL & " and CURRENCY_AMOUNT='" & SqlText(m_Affectations(l_i).m_ISODevise) & "'"
                l_strSQL = l_strSQL & " and BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()
            Next l_i

            l_objCmd = Nothing

        Catch e As Exception

            l_objCmd = Nothing

            RaiseComException(" [ 21201 ] " & e.Message)

        End Try

        DoParDevise = True

    End Function

    Public Function DoParMontant(ByRef p_objConn As Connection,
                                 ByVal p_iIDBATCH As Integer,
                                 ByVal p_strVPNAme As String) As Boolean
        ' Rule type 3: compares each row's amount, converted to the reference currency, with the
        ' assignment's bounds. Before any update it returns False through SetError when
        ' p_strVPNAme has no reference currency (21302) or a batch currency has no rate (21303).
        ' Database errors throw 21301.
        Dim l_objCmd As Command
        Dim l_objSet As Recordset

        Dim l_strSQL As String
        Dim l_i As Integer
        Dim l_strErr As String

        l_objSet = Nothing
        l_objCmd = New Command

        Try

            l_objCmd.ActiveConnection = p_objConn

            ' Only the existence of a row matters here. The currency itself is picked up by the
            ' joins below, per row VPNAME.
            l_strSQL = "select DEVISE from DEVISE_REF_WEB where VPNAME='" & SqlText(p_strVPNAme) & "'"
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute

            ' The recordset is closed inside this branch because Exit Function skips the Close
            ' that follows.
            If l_objSet.EOF = True Then
                l_objSet.Close()
                l_objSet = Nothing
                SetError(" [ 21302 ] No reference devise ! ")
                DoParMontant = False
                Exit Function
            End If
            l_objSet.Close()
            l_objSet = Nothing

            ' CONV is 2 for the reference currency itself, 1 when a rate exists and 0 when neither
            ' holds. Every currency of the batch's rows in the temporary table is checked, not only the ones a
            ' rule names.
            l_strSQL = "Select " & VT_TEMP() & ".CURRENCY_AMOUNT,(Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & ".CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN 2 WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & ".CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0 ELSE 1 END) as CONV FROM " & VT_TEMP() & "  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & ".VPNAME  left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & ".VPNAME  where IDBATCH=" & p_iIDBATCH & " group by " & VT_TEMP() & ".CURRENCY_AMOUNT,DEVISE_REF_WEB.DEVISE,COURS_DEVISE_WEB.COURS"
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute

            l_strErr = ""
            ' Joins every CONV=0 currency into one message, so two gaps give a list such as "CHF,
            ' JPY".
            While l_objSet.EOF = False
                If l_objSet.Fields("CONV").Value = 0 Then
                    If l_strErr <> "" Then
                        l_strErr = l_strErr & ", "
                    End If
                    l_strErr = l_strErr & l_objSet.Fields("CURRENCY_AMOUNT").Value
                End If
                l_objSet.MoveNext()
            End While

            l_objSet.Close()
            l_objSet = Nothing

            ' One missing rate blocks the whole rule, so no row is moved on a partial conversion.
            If l_strErr <> "" Then
                SetError(" [ 21303 ] Missing devise conversion for " & l_strErr & " !")
                DoParMontant = False
                Exit Function
            End If

            For l_i = 0 To m_iAffectations

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "',BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                End If

                ' The subquery reads the same row again under the alias VT_TEMP()2, joined on
                ' IDTRSVIR, to get its converted amount: AMOUNT as it is for the reference
                ' currency, AMOUNT / COURS otherwise. With AMOUNT 1500 and COURS 1.5 it yields
                ' 1000. The checks above rule out the 0 branch.
                If m_Affectations(l_i).m_CmpOp = "><" Then
                    l_strSQL = l_strSQL & " and (Select Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                        "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0   " &
                        "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS   " &
                        "		END as amount_conv " &
                        " FROM " & VT_TEMP() & " " & VT_TEMP() & "2  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME where " & VT_TEMP() & "2.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR "
                    ' BETWEEN makes '><' inclusive at both ends, so bounds 1000 and 5000 accept
                    ' 1000 and 5000 themselves. CStr follows the current culture, so Replace turns
                    ' a French '1234,5' into the '1234.5' that SQL expects.
                    l_strSQL = l_strSQL & ") between " & CStr(m_Affectations(l_i).m_ComF1).Replace(",", ".")
                    l_strSQL = l_strSQL & " and " & CStr(m_Affectations(l_i).m_ComF2).Replace(",", ".")
                ElseIf m_Affectations(l_i).m_CmpOp = ">" Then
                    l_strSQL = l_strSQL & " and (Select Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                        "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0   " &
                        "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS   " &
                        "		END as amount_conv " &
                        " FROM " & VT_TEMP() & " " & VT_TEMP() & "2  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME where " & VT_TEMP() & "2.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR "
                    ' '>' and '<' are strict and use only m_ComF1; m_ComF2 is read only for '><'.
                    l_strSQL = l_strSQL & ")>" & CStr(m_Affectations(l_i).m_ComF1).Replace(",", ".")
                ElseIf m_Affectations(l_i).m_CmpOp = "<" Then
                    l_strSQL = l_strSQL & " and (Select Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                        "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0   " &
                        "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS   " &
                        "		END as amount_conv " &
                        " FROM " & VT_TEMP() & " " & VT_TEMP() & "2  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME where " & VT_TEMP() & "2.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR "
                    l_strSQL = l_strSQL & ")<" & CStr(m_Affectations(l_i).m_ComF1).Replace(",", ".")
                ElseIf m_Affectations(l_i).m_CmpOp = "=" Then
                    l_strSQL = l_strSQL & " and (Select Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                        "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0   " &
                        "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS   " &
                        "		END as amount_conv " &
                        " FROM " & VT_TEMP() & " " & VT_TEMP() & "2  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME where " & VT_TEMP() & "2.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR "
                    ' '=' tests the division result exactly, so a converted 999.9999 does not
                    ' equal 1000. With an operator other than these four, no amount condition is
                    ' added, and the assignment then matches every remaining row of its payer.
                    l_strSQL = l_strSQL & ")=" & CStr(m_Affectations(l_i).m_ComF1).Replace(",", ".")
                End If

                l_strSQL = l_strSQL & " and (BANKEMET is null or BANKEMET = (SELECT VPNAME FROM ENTITE E WHERE E.VPNAME=" & VT_TEMP() & ".BANKEMET and E.AS_TRANSITION = 1))"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()

                ' Repeats the same amount filter for rows already on the assignment's bank. The
                ' two blocks must stay identical, or the two groups of rows would be judged by
                ' different bounds.
                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                End If

                If m_Affectations(l_i).m_CmpOp = "><" Then
                    l_strSQL = l_strSQL & " and (Select Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                        "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0   " &
                        "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS   " &
                        "		END as amount_conv " &
                        " FROM " & VT_TEMP() & " " & VT_TEMP() & "2  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME where " & VT_TEMP() & "2.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR "
                    l_strSQL = l_strSQL & ") between " & CStr(m_Affectations(l_i).m_ComF1).Replace(",", ".")
                    l_strSQL = l_strSQL & " and " & CStr(m_Affectations(l_i).m_ComF2).Replace(",", ".")
                ElseIf m_Affectations(l_i).m_CmpOp = ">" Then
                    l_strSQL = l_strSQL & " and (Select Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                        "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0   " &
                        "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS   " &
                        "		END as amount_conv " &
                        " FROM " & VT_TEMP() & " " & VT_TEMP() & "2  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME where " & VT_TEMP() & "2.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR "
                    l_strSQL = l_strSQL & ")>" & CStr(m_Affectations(l_i).m_ComF1).Replace(",", ".")
                ElseIf m_Affectations(l_i).m_CmpOp = "<" Then
                    l_strSQL = l_strSQL & " and (Select Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                        "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0   " &
                        "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS   " &
                        "		END as amount_conv " &
                        " FROM " & VT_TEMP() & " " & VT_TEMP() & "2  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME where " & VT_TEMP() & "2.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR "
                    l_strSQL = l_strSQL & ")<" & CStr(m_Affectations(l_i).m_ComF1).Replace(",", ".")
                ElseIf m_Affectations(l_i).m_CmpOp = "=" Then
                    l_strSQL = l_strSQL & " and (Select Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                        "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0   " &
                        "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS   " &
                        "		END as amount_conv " &
                        " FROM " & VT_TEMP() & " " & VT_TEMP() & "2  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME where " & VT_TEMP() & "2.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR "
                    l_strSQL = l_strSQL & ")=" & CStr(m_Affectations(l_i).m_ComF1).Replace(",", ".")
                End If

                ' Replaces the transition-bank test of the first statement; the amount filter
                ' itself is unchanged.
                l_strSQL = l_strSQL & " and BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()
            Next l_i

            l_objCmd = Nothing

        Catch e As Exception

            l_objCmd = Nothing

            RaiseComException(" [ 21301 ] " & e.Message)

        End Try

        DoParMontant = True

    End Function

    Public Function DoParPayeur(ByRef p_objConn As Connection,
                                ByVal p_iIDBATCH As Integer) As Boolean
        ' Rule type 4: matches on payer alone, so the first assignment for a payer moves all that
        ' payer's remaining rows on transition accounts, and later assignments for the same payer
        ' find nothing. Errors throw 21401.
        Dim l_objCmd As Command
        Dim l_strSQL As String
        Dim l_i As Integer

        l_objCmd = New Command

        Try

            l_objCmd.ActiveConnection = p_objConn

            For l_i = 0 To m_iAffectations

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "',BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                End If

                l_strSQL = l_strSQL & " and (BANKEMET is null or BANKEMET = (SELECT VPNAME FROM ENTITE E WHERE E.VPNAME=" & VT_TEMP() & ".BANKEMET and E.AS_TRANSITION = 1))"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                End If

                l_strSQL = l_strSQL & " and BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()
            Next l_i

            l_objCmd = Nothing

        Catch e As Exception

            l_objCmd = Nothing

            RaiseComException(" [ 21401 ] " & e.Message)

        End Try

        DoParPayeur = True

    End Function

    Public Function DoParBanquePaye(ByRef p_objConn As Connection,
                                    ByVal p_iIDBATCH As Integer) As Boolean

        ' Rule type 5: matches the payer plus a beneficiary whose bank code starts with m_CodeID,
        ' found either in BENEF_TMP for the same transaction or in BENEF by name. Errors throw
        ' 21501.
        Dim l_objCmd As Command
        Dim l_strSQL As String
        Dim l_i As Integer

        l_objCmd = New Command

        Try

            l_objCmd.ActiveConnection = p_objConn

            For l_i = 0 To m_iAffectations

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "',BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                    ' Opens a parenthesised OR. The first branch looks up the beneficiary in
                    ' BENEF_TMP by IDTRSVIR and name, and the bank-code test below is appended
                    ' inside that subquery before it is closed.
                    l_strSQL = l_strSQL & " and (BENEF_NAME=(select BENEF_NAME from BENEF_TMP where " & VT_TEMP() & ".IDTRSVIR=BENEF_TMP.IDTRSVIR and BENEF_NAME=" & VT_TEMP() & ".BENEF_NAME"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                    l_strSQL = l_strSQL & " and (PAYE=(select BENEF_NAME from BENEF_TMP where " & VT_TEMP() & ".IDTRSVIR=BENEF_TMP.IDTRSVIR and BENEF_NAME=" & VT_TEMP() & ".PAYE"
                End If

                ' m_TypeId 1 tests BENEF_BIC_CODE and any other value tests BANK_ID_OTHER. LIKE
                ' with a trailing % is a prefix test, so code 'XX' matches 'XX12' and 'XX99'.
                If m_Affectations(l_i).m_TypeId = 1 Then
                    l_strSQL = l_strSQL & " and BENEF_BIC_CODE like '" & SqlText(CStr(m_Affectations(l_i).m_CodeID)) & "%'"
                Else
                    l_strSQL = l_strSQL & " and BANK_ID_OTHER like '" & SqlText(CStr(m_Affectations(l_i).m_CodeID)) & "%'"
                End If
                ' Closes the BENEF_TMP subquery. The OR branch then tries the BENEF table by name
                ' alone with the same code test, and the final '))' closes that subquery and the
                ' whole OR group.
                l_strSQL = l_strSQL & ")"
                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " or BENEF_NAME=(select BENEF_NAME from BENEF where BENEF_NAME=" & VT_TEMP() & ".BENEF_NAME"
                Else
                    l_strSQL = l_strSQL & " or PAYE=(select BENEF_NAME from BENEF where BENEF_NAME=" & VT_TEMP() & ".PAYE"
                End If
                If m_Affectations(l_i).m_TypeId = 1 Then
                    l_strSQL = l_strSQL & " and BENEF_BIC_CODE like '" & SqlText(CStr(m_Affectations(l_i).m_CodeID)) & "%'"
                Else
                    l_strSQL = l_strSQL & " and BANK_ID_OTHER like '" & SqlText(CStr(m_Affectations(l_i).m_CodeID)) & "%'"
                End If
                l_strSQL = l_strSQL & "))"

                l_strSQL = l_strSQL & " and (BANKEMET is null or BANKEMET = (SELECT VPNAME FROM ENTITE E WHERE E.VPNAME=" & VT_TEMP() & ".BANKEMET and E.AS_TRANSITION = 1))"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                    ' Same beneficiary test as in the first statement; only the bank condition
                    ' differs.
                    l_strSQL = l_strSQL & " and (BENEF_NAME=(select BENEF_NAME from BENEF_TMP where " & VT_TEMP() & ".IDTRSVIR=BENEF_TMP.IDTRSVIR and BENEF_NAME=" & VT_TEMP() & ".BENEF_NAME"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                    l_strSQL = l_strSQL & " and (PAYE=(select BENEF_NAME from BENEF_TMP where " & VT_TEMP() & ".IDTRSVIR=BENEF_TMP.IDTRSVIR and BENEF_NAME=" & VT_TEMP() & ".PAYE"
                End If

                If m_Affectations(l_i).m_TypeId = 1 Then
                    l_strSQL = l_strSQL & " and BENEF_BIC_CODE like '" & SqlText(CStr(m_Affectations(l_i).m_CodeID)) & "%'"
                Else
                    l_strSQL = l_strSQL & " and BANK_ID_OTHER like '" & SqlText(CStr(m_Affectations(l_i).m_CodeID)) & "%'"
                End If
                l_strSQL = l_strSQL & ")"
                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " or BENEF_NAME=(select BENEF_NAME from BENEF where BENEF_NAME=" & VT_TEMP() & ".BENEF_NAME"
                Else
                    l_strSQL = l_strSQL & " or PAYE=(select BENEF_NAME from BENEF where BENEF_NAME=" & VT_TEMP() & ".PAYE"
                End If
                If m_Affectations(l_i).m_TypeId = 1 Then
                    l_strSQL = l_strSQL & " and BENEF_BIC_CODE like '" & SqlText(CStr(m_Affectations(l_i).m_CodeID)) & "%'"
                Else
                    l_strSQL = l_strSQL & " and BANK_ID_OTHER like '" & SqlText(CStr(m_Affectations(l_i).m_CodeID)) & "%'"
                End If
                l_strSQL = l_strSQL & "))"

                l_strSQL = l_strSQL & " and BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()
            Next l_i

            l_objCmd = Nothing

        Catch e As Exception

            l_objCmd = Nothing

            RaiseComException(" [ 21501 ] " & e.Message)

        End Try

        DoParBanquePaye = True

    End Function
    Public Function DoParDateOp(ByRef p_objConn As Connection,
                                ByVal p_iIDBATCH As Integer) As Boolean
        ' Rule type 6: compares OP_DATE with days counted from the current date, using m_ComF1
        ' and, for a range, m_ComF2 as day offsets. Errors throw 21601.
        Dim l_objCmd As Command
        Dim l_strSQL As String
        Dim l_i As Integer
        Dim l_dStartDate As Date = Nothing
        Dim l_dEndDate As Date = Nothing

        Dim l_sStartDate As String
        Dim l_sEndDate As String

        l_objCmd = New Command

        Try

            l_objCmd.ActiveConnection = p_objConn

            For l_i = 0 To m_iAffectations
                ' Both dates restart from Date.Now for each assignment, so offsets never add up
                ' across iterations.
                l_dStartDate = Date.Now
                l_dEndDate = Date.Now

                ' Adds m_ComF1 days to today, so -2 gives two days ago. The format keeps only the
                ' day and forces 00:00:00.
                l_dStartDate = l_dStartDate.AddDays(m_Affectations(l_i).m_ComF1)
                ' The backslashes make t, s and the quotes literal, producing an ODBC timestamp
                ' escape of the form {ts 'yyyy-MM-dd 00:00:00'}. InvariantInfo keeps the digits
                ' and separators independent of the thread culture.
                l_sStartDate = l_dStartDate.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                ' By default the end is the last second of the start day, which makes '=' cover
                ' that whole day.
                l_sEndDate = l_dStartDate.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)


                ' Only '><' moves the end to m_ComF2 days from today. With F1 -7 and F2 0, the
                ' range runs from midnight seven days ago to 23:59:59 today.
                If m_Affectations(l_i).m_CmpOp = "><" Then
                    l_dEndDate = l_dEndDate.AddDays(m_Affectations(l_i).m_ComF2)
                    l_sEndDate = l_dEndDate.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                End If

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "',BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                End If

                ' '>' and '<' compare with midnight of the start day. With F1 0, '>' keeps rows
                ' after midnight today and '<' keeps rows before today. An unknown operator adds
                ' no date condition.
                If m_Affectations(l_i).m_CmpOp = "><" Then
                    l_strSQL = l_strSQL & " and OP_DATE between " & l_sStartDate
                    l_strSQL = l_strSQL & " and " & l_sEndDate
                ElseIf m_Affectations(l_i).m_CmpOp = ">" Then
                    l_strSQL = l_strSQL & " and OP_DATE>" & l_sStartDate
                ElseIf m_Affectations(l_i).m_CmpOp = "<" Then
                    l_strSQL = l_strSQL & " and OP_DATE<" & l_sStartDate
                ElseIf m_Affectations(l_i).m_CmpOp = "=" Then
                    l_strSQL = l_strSQL & " and OP_DATE between " & l_sStartDate
                    l_strSQL = l_strSQL & " and " & l_sEndDate
                End If
                l_strSQL = l_strSQL & " and (BANKEMET is null or BANKEMET = (SELECT VPNAME FROM ENTITE E WHERE E.VPNAME=" & VT_TEMP() & ".BANKEMET and E.AS_TRANSITION = 1))"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                End If

                ' Same date test as in the first statement, for rows already on the assignment's
                ' bank.
                If m_Affectations(l_i).m_CmpOp = "><" Then
                    l_strSQL = l_strSQL & " and OP_DATE between " & l_sStartDate
                    l_strSQL = l_strSQL & " and " & l_sEndDate
                ElseIf m_Affectations(l_i).m_CmpOp = ">" Then
                    l_strSQL = l_strSQL & " and OP_DATE>" & l_sStartDate
                ElseIf m_Affectations(l_i).m_CmpOp = "<" Then
                    l_strSQL = l_strSQL & " and OP_DATE<" & l_sStartDate
                ElseIf m_Affectations(l_i).m_CmpOp = "=" Then
                    l_strSQL = l_strSQL & " and OP_DATE between " & l_sStartDate
                    l_strSQL = l_strSQL & " and " & l_sEndDate
                End If

                l_strSQL = l_strSQL & " and BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()
            Next l_i

            l_objCmd = Nothing

        Catch e As Exception

            l_objCmd = Nothing

            RaiseComException(" [ 21601 ] " & e.Message)

        End Try

        DoParDateOp = True

    End Function

    ' Multi-compte
    Public Function DoParPool(ByRef p_objConn As Connection,
                              ByVal p_iIDBATCH As Integer,
                              ByVal p_strVPNAme As String) As Boolean
        ' Rule type 7 works from targets, not from the assignment list. It reads the pool accounts
        ' of the objective's latest job with what each should still receive, then gives each
        ' STATUS=12 transition row, largest converted amount first, to the matching account with
        ' the most left. Gaps in reference currency or rates return False (21702, 21703). A
        ' missing objective or a database error throws (21704, 21701).
        Dim l_objCmd As Command
        Dim l_objSet As Recordset
        Dim l_objSet2 As Recordset

        Dim l_strSQL As String
        Dim l_iIDOBJ As Integer
        Dim l_iIDTRSVIR As Integer

        Dim l_dCnt As Double
        Dim L_dAmountRef As Double
        Dim l_dData As Double

        Dim l_strDstBnk As String
        Dim l_strDstCpt As String

        Dim l_iCnt As Integer
        Dim l_j As Integer
        ' Index of the chosen pool entry, -1 while none matches.
        Dim l_iTotalCnt As Integer
        ' 1 when the row's bank may be replaced (no bank, or a transition entity); 0 when the
        ' chosen account must be on the row's own bank.
        Dim l_iBnkTransit As Integer

        Dim l_strBanqueEm As String
        Dim l_strPayeur As String
        Dim l_strErr As String

        ' Collection de l'objet structuré Pool
        Dim l_objPoolList(100) As PoolItemCalcul


        l_objSet = Nothing
        l_objSet2 = Nothing
        l_objCmd = New Command

        Try

            l_objCmd.ActiveConnection = p_objConn

            ' Same reference-currency and rate checks as DoParMontant, reported with this method's
            ' codes. Every target and row amount below is a converted value.
            l_strSQL = "select DEVISE from DEVISE_REF_WEB where VPNAME='" & SqlText(p_strVPNAme) & "'"
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute

            If l_objSet.EOF = True Then
                l_objSet.Close()
                l_objSet = Nothing
                SetError(" [ 21702 ] No reference devise ! ")
                DoParPool = False
                Exit Function
            End If
            l_objSet.Close()
            l_objSet = Nothing

            l_strSQL = "Select " & VT_TEMP() & ".CURRENCY_AMOUNT,(Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & ".CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN 2 WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & ".CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0 ELSE 1 END) as CONV FROM " & VT_TEMP() & "  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & ".VPNAME  left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & ".VPNAME  where IDBATCH=" & p_iIDBATCH & " group by " & VT_TEMP() & ".CURRENCY_AMOUNT,DEVISE_REF_WEB.DEVISE,COURS_DEVISE_WEB.COURS"
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute

            l_strErr = ""
            While l_objSet.EOF = False
                If l_objSet.Fields("CONV").Value = 0 Then
                    If l_strErr <> "" Then
                        l_strErr = l_strErr & ", "
                    End If
                    l_strErr = l_strErr & l_objSet.Fields("CURRENCY_AMOUNT").Value
                End If
                l_objSet.MoveNext()
            End While

            l_objSet.Close()
            l_objSet = Nothing

            If l_strErr <> "" Then
                SetError(" [ 21703 ] Missing devise conversion for " & l_strErr & " !")
                DoParPool = False
                Exit Function
            End If

            ' OBJ_TYPE=1 selects the pool objective for this entity and transfer type; only the
            ' first row returned is used.
            l_strSQL = "select IDOBJ from RP_OBJECTIF where VPNAME='" & SqlText(p_strVPNAme) & "' and OBJ_TYPE=1 and VIR_TYPE=" & m_VirType
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute

            If l_objSet.EOF = False Then
                l_iIDOBJ = l_objSet.Fields("IDOBJ").Value
            Else
                l_objSet.Close()
                l_objSet = Nothing
                ' This throw happens inside the Try, so the Catch rethrows it with 21701 in front,
                ' and the caller sees both codes in one message.
                RaiseComException(" [ 21704 ] No Objectif found for this type of payment.")
            End If

            l_objSet.Close()
            l_objSet = Nothing

            ' l_dCnt is the converted total of every row of the batch in the temporary table, whatever its
            ' status. It is the base that each pool percentage is applied to.
            l_strSQL = "Select sum(Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0 ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS END) as cnt FROM " & VT_TEMP() & " " & VT_TEMP() & "2 LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME where " & VT_TEMP() & "2.IDBATCH=" & p_iIDBATCH
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute
            If l_objSet.EOF = False Then
                l_dCnt = l_objSet.Fields("cnt").Value
            Else
                l_dCnt = 0
            End If


            l_objSet.Close()
            l_objSet = Nothing

            l_iCnt = 0
            ' TOTAL_CIBLE_NEW is the account's target minus what it has already received, plus its
            ' POURCENT share of this batch's total. ALREADY_REP is the converted sum of batch rows
            ' with STATUS<>11 already on that bank and account. Only entries of the objective's
            ' latest DATE_JOB are read, highest TOTAL_CIBLE_NEW first. l_dCnt is written as text
            ' with a '.' decimal point.
            l_strSQL = "select PAYEUR,BANQUE,CPTE,(TOTAL_CIBLE-TOTAL_AFFECTE+((CAST(" & CStr(l_dCnt).Replace(",", ".") & " as NUMERIC(19,5))*RP_OBJECTIF_POOL.POURCENT)/100)) as TOTAL_CIBLE_NEW ," &
                            "( Select sum(Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT    " &
                            "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0   " &
                            "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS  " &
                            "		END) FROM " & VT_TEMP() & " " & VT_TEMP() & "2  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME  left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME " &
                            "             where (" & VT_TEMP() & "2.STATUS <> 11 And " & VT_TEMP() & "2.BANKEMET = RP_OBJECTIF_POOL.BANQUE And " & VT_TEMP() & "2.ACCT_FROM = RP_OBJECTIF_POOL.CPTE And " & VT_TEMP() & "2.IDBATCH=" & p_iIDBATCH & ")  ) as ALREADY_REP " &
                            "            from RP_OBJECTIF_POOL, RP_OBJECTIF_JOB, RP_OBJECTIF_JOB_POOL where RP_OBJECTIF_JOB.IDOBJ = " & CStr(l_iIDOBJ) & " and RP_OBJECTIF_JOB.IDJOB=RP_OBJECTIF_JOB_POOL.IDJOB " &
                            " and RP_OBJECTIF_POOL.IDCPTEPOOL=RP_OBJECTIF_JOB_POOL.IDCPTEPOOL " &
                            " and RP_OBJECTIF_JOB.DATE_JOB=(select max(J2.DATE_JOB) from RP_OBJECTIF_JOB J2 where J2.IDOBJ=" & CStr(l_iIDOBJ) & ") order by TOTAL_CIBLE_NEW desc"
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute
            While l_objSet.EOF = False

                ' The list starts with slots 0 to 100 and grows past them. l_iCnt ends as the
                ' number of rows loaded.
                If l_iCnt > UBound(l_objPoolList) Then
                    ReDim Preserve l_objPoolList(l_iCnt)
                End If
                l_objPoolList(l_iCnt) = New PoolItemCalcul
                l_objPoolList(l_iCnt).l_strPayeur = CStr(l_objSet.Fields("PAYEUR").Value).Trim
                l_objPoolList(l_iCnt).l_strBanque = CStr(l_objSet.Fields("BANQUE").Value).Trim
                l_objPoolList(l_iCnt).l_strCpte = CStr(l_objSet.Fields("CPTE").Value).Trim
                l_objPoolList(l_iCnt).l_fAmountRef = CDbl(l_objSet.Fields("TOTAL_CIBLE_NEW").Value)
                ' ALREADY_REP is NULL when no batch row is on the account yet, and the target then
                ' stays whole. Example: l_dCnt 10000, POURCENT 30, TOTAL_CIBLE 500 and
                ' TOTAL_AFFECTE 200 give 300 + 3000 = 3300, and with ALREADY_REP 800 the entry
                ' starts at 2500.
                If Not Convert.IsDBNull(l_objSet.Fields("ALREADY_REP").Value) Then
                    l_objPoolList(l_iCnt).l_fAmountRef = l_objPoolList(l_iCnt).l_fAmountRef - CDbl(l_objSet.Fields("ALREADY_REP").Value)
                End If

                l_objSet.MoveNext()
                l_iCnt = l_iCnt + 1

            End While

            l_objSet.Close()
            l_objSet = Nothing


            '<--------------------02082013 ajout de "(case WHEN VIR_TYPE=6 THEN ..." à la place de "" et mettre *.PAYEUR

            l_strSQL = "Select (Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                       "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0  " &
                       "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS  " &
                       "		END) as AMOUNT, IDTRSVIR, E.AS_TRANSITION AS BNK_TRANSITION, BANKEMET,  (case WHEN VIR_TYPE=6 THEN " & VT_TEMP() & "2.PAYE ELSE " & VT_TEMP() & "2.PAYEUR END) as PAYEUR" &
                       " FROM " & VT_TEMP() & " " & VT_TEMP() & "2 " &
                       "        left outer join COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME " &
                       "         left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME " &
                       "         left outer join ENTITE E on E.VPNAME=" & VT_TEMP() & "2.BANKEMET " &
                       " where " & VT_TEMP() & "2.STATUS = 12 and " & VT_TEMP() & "2.VIR_TYPE=? and " & VT_TEMP() & "2.IDBATCH=? and " & VT_TEMP() & "2.ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE=" & VT_TEMP() & "2.ACCT_FROM and C.AS_TRANSITION_CPTE=1) order by AMOUNT desc"
            ' Rows still to place: STATUS=12, this transfer type and batch, on a transition
            ' account, with amounts converted as above. The payer is read from PAYE when VIR_TYPE
            ' is 6, matching how the update-based rules choose their column.
            l_objCmd.CommandText = l_strSQL
            ' The two '?' markers are bound by position, so VIR_TYPE must be appended before
            ' IDBATCH.
            l_objCmd.Parameters.Append(l_objCmd.CreateParameter("VIR_TYPE", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, m_VirType))
            l_objCmd.Parameters.Append(l_objCmd.CreateParameter("IDBATCH", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, p_iIDBATCH))
            l_objSet2 = l_objCmd.Execute
            ' The parameters are removed right after Execute, so the UPDATE text that later runs
            ' on the same Command goes out without them.
            l_objCmd.Parameters.Delete("IDBATCH")
            l_objCmd.Parameters.Delete("VIR_TYPE")

            While l_objSet2.EOF = False
                l_iIDTRSVIR = l_objSet2.Fields("IDTRSVIR").Value

                ' A row with no issuing bank may take a pool account on any bank, just like a row
                ' on a transition bank. Otherwise BNK_TRANSITION from ENTITE decides whether the
                ' bank has to match.
                If Not Convert.IsDBNull(l_objSet2.Fields("BANKEMET").Value) Then
                    l_iBnkTransit = l_objSet2.Fields("BNK_TRANSITION").Value

                    l_strBanqueEm = CStr(l_objSet2.Fields("BANKEMET").Value).Trim
                Else
                    l_iBnkTransit = 1
                    l_strBanqueEm = ""
                End If

                l_strPayeur = CStr(l_objSet2.Fields("PAYEUR").Value).Trim
                l_dData = CDbl(l_objSet2.Fields("AMOUNT").Value)

                l_strDstBnk = ""
                l_strDstCpt = ""
                L_dAmountRef = 0
                l_iTotalCnt = -1
                ' Among entries of the same payer, and of the same bank when the bank is kept,
                ' this keeps the one with the largest remaining amount; on a tie the earlier entry
                ' stays. With A at 2500 and B at 1800, a 1200 row goes to A, leaving 1300, and a
                ' following 900 row goes to B.
                For l_j = 0 To l_iCnt - 1
                    If l_strPayeur = l_objPoolList(l_j).l_strPayeur And
                        (l_iBnkTransit = 1 Or (l_iBnkTransit = 0 And l_objPoolList(l_j).l_strBanque = l_strBanqueEm)) Then

                        If l_strDstBnk = "" Or l_objPoolList(l_j).l_fAmountRef > L_dAmountRef Then
                            l_strDstCpt = l_objPoolList(l_j).l_strCpte
                            l_strDstBnk = l_objPoolList(l_j).l_strBanque
                            L_dAmountRef = l_objPoolList(l_j).l_fAmountRef
                            l_iTotalCnt = l_j
                        End If

                    End If
                Next

                ' A row with no matching pool entry is left unchanged at STATUS=12.
                If Not (l_strDstBnk = "" And l_strDstCpt = "") And Not (l_iTotalCnt = -1) Then

                    l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                    l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(l_strDstCpt) & "' "
                    ' The bank is rewritten only when it was replaceable. A kept bank already
                    ' equals the chosen entry's bank because of the match above.
                    If l_iBnkTransit = 1 Then
                        l_strSQL = l_strSQL & ",BANKEMET='" & SqlText(l_strDstBnk) & "' "
                    End If
                    ' Updates by IDTRSVIR alone, and the STATUS=12 condition keeps a row from
                    ' being placed twice.
                    l_strSQL = l_strSQL & " where STATUS=12 and IDTRSVIR=" & CStr(l_iIDTRSVIR)
                    l_objCmd.CommandText = l_strSQL
                    l_objCmd.Execute()

                    ' The remainder may go below zero. The entry stays eligible, but any entry
                    ' with more left is then preferred.
                    l_objPoolList(l_iTotalCnt).l_fAmountRef = l_objPoolList(l_iTotalCnt).l_fAmountRef - l_dData

                End If

                l_objSet2.MoveNext()
            End While

            l_objSet2.Close()
            l_objSet2 = Nothing

            l_objCmd = Nothing
            l_objSet = Nothing
            l_objSet2 = Nothing

        Catch e As Exception
            l_objCmd = Nothing
            l_objSet = Nothing
            l_objSet2 = Nothing
            RaiseComException(" [ 21701 ] " & e.Message)
        End Try

        DoParPool = True

    End Function

    ' Multi-compte
    Public Function DoParPaysPayeDev(ByRef p_objConn As Connection,
                                     ByVal p_iIDBATCH As Integer) As Boolean
        ' Rule type 8: like DoParBanquePaye, but the beneficiary test is BENEF_BANK_COUNTRY equal
        ' to the assignment's ISO country, and the row's CURRENCY_AMOUNT must also equal the
        ' assignment's ISO currency. Errors throw 21801.
        Dim l_objCmd As Command
        Dim l_strSQL As String
        Dim l_i As Integer

        l_objCmd = New Command

        Try
            l_objCmd.ActiveConnection = p_objConn

            For l_i = 0 To m_iAffectations

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "',BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                    l_strSQL = l_strSQL & " and (BENEF_NAME=(select BENEF_NAME from BENEF_TMP where " & VT_TEMP() & ".IDTRSVIR=BENEF_TMP.IDTRSVIR and BENEF_NAME=" & VT_TEMP() & ".BENEF_NAME"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                    l_strSQL = l_strSQL & " and (PAYE=(select BENEF_NAME from BENEF_TMP where " & VT_TEMP() & ".IDTRSVIR=BENEF_TMP.IDTRSVIR and BENEF_NAME=" & VT_TEMP() & ".PAYE"
                End If

                ' The country is compared exactly, not as a prefix.
                l_strSQL = l_strSQL & " and BENEF_BANK_COUNTRY = '" & SqlText(CStr(m_Affectations(l_i).m_ISOCountry)) & "'"
                l_strSQL = l_strSQL & ")"
                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " or BENEF_NAME=(select BENEF_NAME from BENEF where BENEF_NAME=" & VT_TEMP() & ".BENEF_NAME"
                Else
                    l_strSQL = l_strSQL & " or PAYE=(select BENEF_NAME from BENEF where BENEF_NAME=" & VT_TEMP() & ".PAYE"
                End If
                l_strSQL = l_strSQL & " and BENEF_BANK_COUNTRY = '" & SqlText(CStr(m_Affectations(l_i).m_ISOCountry)) & "'"
                l_strSQL = l_strSQL & "))"

                ' Placed after the closing '))', so the currency test applies to the row itself
                ' whichever beneficiary branch matched.
                l_strSQL = l_strSQL & " and " & VT_TEMP() & ".CURRENCY_AMOUNT='" & SqlText(m_Affectations(l_i).m_ISODevise) & "'"
                l_strSQL = l_strSQL & " and (BANKEMET is null or BANKEMET = (SELECT VPNAME FROM ENTITE E WHERE E.VPNAME=" & VT_TEMP() & ".BANKEMET and E.AS_TRANSITION = 1))"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(m_Affectations(l_i).m_CpteAff) & "'"
                l_strSQL = l_strSQL & " where STATUS=12 and VIR_TYPE=" & m_VirType
                l_strSQL = l_strSQL & " and IDBATCH=" & p_iIDBATCH

                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " and PAYE='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                    l_strSQL = l_strSQL & " and (BENEF_NAME=(select BENEF_NAME from BENEF_TMP where " & VT_TEMP() & ".IDTRSVIR=BENEF_TMP.IDTRSVIR and BENEF_NAME=" & VT_TEMP() & ".BENEF_NAME"
                Else
                    l_strSQL = l_strSQL & " and PAYEUR='" & SqlText(m_Affectations(l_i).m_Payeur) & "'"
                    l_strSQL = l_strSQL & " and (PAYE=(select BENEF_NAME from BENEF_TMP where " & VT_TEMP() & ".IDTRSVIR=BENEF_TMP.IDTRSVIR and BENEF_NAME=" & VT_TEMP() & ".PAYE"
                End If

                l_strSQL = l_strSQL & " and BENEF_BANK_COUNTRY = '" & SqlText(CStr(m_Affectations(l_i).m_ISOCountry)) & "'"
                l_strSQL = l_strSQL & ")"
                If m_VirType = 6 Then
                    l_strSQL = l_strSQL & " or BENEF_NAME=(select BENEF_NAME from BENEF where BENEF_NAME=" & VT_TEMP() & ".BENEF_NAME"
                Else
                    l_strSQL = l_strSQL & " or PAYE=(select BENEF_NAME from BENEF where BENEF_NAME=" & VT_TEMP() & ".PAYE"
                End If
                l_strSQL = l_strSQL & " and BENEF_BANK_COUNTRY = '" & SqlText(CStr(m_Affectations(l_i).m_ISOCountry)) & "'"
                l_strSQL = l_strSQL & "))"

                l_strSQL = l_strSQL & " and " & VT_TEMP() & ".CURRENCY_AMOUNT='" & SqlText(m_Affectations(l_i).m_ISODevise) & "'"
                l_strSQL = l_strSQL & " and BANKEMET='" & SqlText(m_Affectations(l_i).m_BanqueAff) & "'"
                l_strSQL = l_strSQL & " and ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = " & VT_TEMP() & ".ACCT_FROM and C.AS_TRANSITION_CPTE = 1)"

                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()
            Next l_i

            l_objCmd = Nothing

        Catch e As Exception

            l_objCmd = Nothing

            RaiseComException(" [ 21801 ] " & e.Message)

        End Try

        DoParPaysPayeDev = True

    End Function

    ' Multi-compte
    Public Function DoParQuotas(ByRef p_objConn As Connection,
                                ByVal p_iIDBATCH As Integer,
                                ByVal p_strVPNAme As String) As Boolean

        ' Rule type 9 fills per-account quotas in priority order. It reads the quotas of the
        ' objective's latest job, subtracts what batch rows no longer at STATUS=12 already count
        ' against them, then gives each STATUS=12 transition row, largest converted amount first,
        ' to the first entry of its payer that still has quota left. Gaps in reference currency or
        ' rates return False (21902, 21903). A missing objective or a database error throws (21904
        ' inside 21901, or 21901).
        Dim l_objCmd As Command
        Dim l_objSet As Recordset
        Dim l_objSet2 As Recordset
        Dim l_strSQL As String
        Dim l_i, l_j As Integer
        Dim l_iIDOBJ As Integer
        Dim l_iIDTRSVIR As Integer
        Dim l_dData As Double
        Dim l_strDstBnk As String
        Dim l_strDstCpt As String
        Dim l_iCnt As Integer
        Dim l_iBnkTransit As Integer
        Dim l_strBanqueEm As String
        Dim l_strPayeurEm As String
        Dim l_strErr As String
        ' Index of the chosen quota entry, -1 while none qualifies.
        Dim l_iDstCpt As Integer

        Dim l_objQuotaList(100) As QuotaItemCalcul

        l_objSet = Nothing
        l_objSet2 = Nothing
        l_objCmd = New Command

        Try

            l_objCmd.ActiveConnection = p_objConn

            ' Same reference-currency and rate checks as DoParMontant, reported with this method's
            ' codes.
            l_strSQL = "select DEVISE from DEVISE_REF_WEB where VPNAME='" & SqlText(p_strVPNAme) & "'"
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute

            If l_objSet.EOF = True Then
                l_objSet.Close()
                l_objSet = Nothing
                SetError(" [ 21902 ] No reference devise ! ")
                DoParQuotas = False
                Exit Function
            End If
            l_objSet.Close()
            l_objSet = Nothing


            l_strSQL = "Select " & VT_TEMP() & ".CURRENCY_AMOUNT,(Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & ".CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN 2 WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & ".CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0 ELSE 1 END) as CONV FROM " & VT_TEMP() & "  LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & ".VPNAME  left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & ".VPNAME  where IDBATCH=" & p_iIDBATCH & " group by " & VT_TEMP() & ".CURRENCY_AMOUNT,DEVISE_REF_WEB.DEVISE,COURS_DEVISE_WEB.COURS"
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute

            l_strErr = ""
            While l_objSet.EOF = False
                If l_objSet.Fields("CONV").Value = 0 Then
                    If l_strErr <> "" Then
                        l_strErr = l_strErr & ", "
                    End If
                    l_strErr = l_strErr & l_objSet.Fields("CURRENCY_AMOUNT").Value
                End If
                l_objSet.MoveNext()
            End While

            l_objSet.Close()
            l_objSet = Nothing

            If l_strErr <> "" Then
                SetError(" [ 21903 ] Missing devise conversion for " & l_strErr & " !")
                DoParQuotas = False
                Exit Function
            End If


            ' OBJ_TYPE=2 selects the quota objective. 21904 is raised inside the Try, so it
            ' reaches the caller behind 21901.
            l_strSQL = "select IDOBJ from RP_OBJECTIF where VPNAME='" & SqlText(p_strVPNAme) & "' and OBJ_TYPE=2 and VIR_TYPE=" & m_VirType
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute

            If l_objSet.EOF = False Then
                l_iIDOBJ = l_objSet.Fields("IDOBJ").Value
            Else
                l_objSet.Close()
                l_objSet = Nothing
                RaiseComException(" [ 21904 ] No Objectif found for this type of payment.")
            End If

            l_objSet.Close()
            l_objSet = Nothing


            l_iCnt = 0

            ' TO_REACH is the configured quota minus the job's recorded QUOTA, and entries already
            ' met are left out. Sorting by PAYEUR and then PRIORITY puts each payer's entries in
            ' priority order, which the first-fit search below relies on.
            l_strSQL = "select PAYEUR,BANQUE,CPTE,EXPRESSION, (RP_OBJECTIF_QUOTA.QUOTA-RP_OBJECTIF_JOB_QUOTA.QUOTA) as TO_REACH " &
                       "            from RP_OBJECTIF_QUOTA, RP_OBJECTIF_JOB, RP_OBJECTIF_JOB_QUOTA where RP_OBJECTIF_JOB.IDOBJ = " & CStr(l_iIDOBJ) & " and (RP_OBJECTIF_QUOTA.QUOTA-RP_OBJECTIF_JOB_QUOTA.QUOTA)>0 " &
                       " and RP_OBJECTIF_JOB.IDJOB=RP_OBJECTIF_JOB_QUOTA.IDJOB " &
                       " and RP_OBJECTIF_QUOTA.IDCPTEQUOTA=RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA " &
                       " and RP_OBJECTIF_JOB.DATE_JOB=(select max(J2.DATE_JOB) from RP_OBJECTIF_JOB J2 where J2.IDOBJ=" & CStr(l_iIDOBJ) & ") order by PAYEUR,PRIORITY asc"

            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute
            While l_objSet.EOF = False

                ' The list grows past its initial 101 slots the same way as the pool list, and
                ' l_iCnt ends as the number of entries, which bounds both passes.
                If l_iCnt > UBound(l_objQuotaList) Then
                    ReDim Preserve l_objQuotaList(l_iCnt)
                End If
                l_objQuotaList(l_iCnt) = New QuotaItemCalcul
                l_objQuotaList(l_iCnt).l_strPayeur = CStr(l_objSet.Fields("PAYEUR").Value).Trim
                l_objQuotaList(l_iCnt).l_strBanque = CStr(l_objSet.Fields("BANQUE").Value).Trim
                l_objQuotaList(l_iCnt).l_strCpte = CStr(l_objSet.Fields("CPTE").Value).Trim
                ' EXPRESSION 0 means a count quota and anything else an amount quota; both passes
                ' below apply it.
                l_objQuotaList(l_iCnt).l_iType = CInt(l_objSet.Fields("EXPRESSION").Value)
                l_objQuotaList(l_iCnt).l_fToReach = CDbl(l_objSet.Fields("TO_REACH").Value)

                l_objSet.MoveNext()

                l_iCnt = l_iCnt + 1
            End While

            l_objSet.Close()
            l_objSet = Nothing

            ' First pass: reads batch rows that are no longer STATUS=12, of every transfer type,
            ' so the quota they already use in this batch is counted before any new row is placed.
            l_strSQL = "Select (Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                       "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0  " &
                       "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS  " &
                       "		END) as AMOUNT, ACCT_FROM, BANKEMET,  (case WHEN VIR_TYPE=6 THEN " & VT_TEMP() & "2.PAYE ELSE " & VT_TEMP() & "2.PAYEUR END) as PAYEUR" &
                       " FROM " & VT_TEMP() & " " & VT_TEMP() & "2 " &
                       "        left outer join COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME " &
                       "         left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME " &
                       " where " & VT_TEMP() & "2.STATUS <> 12 and " & VT_TEMP() & "2.IDBATCH=" & p_iIDBATCH & " order by AMOUNT desc"

            l_objCmd.CommandText = l_strSQL
            l_objSet2 = l_objCmd.Execute

            While l_objSet2.EOF = False
                ' Convert.ToString turns a NULL column into an empty string, so a row without an
                ' account or bank simply matches no entry.
                l_strDstCpt = Convert.ToString(l_objSet2.Fields("ACCT_FROM").Value).Trim
                l_strBanqueEm = Convert.ToString(l_objSet2.Fields("BANKEMET").Value).Trim
                l_strPayeurEm = CStr(l_objSet2.Fields("PAYEUR").Value).Trim
                l_dData = CDbl(l_objSet2.Fields("AMOUNT").Value)

                ' Each row is charged to the first entry with exactly its account, payer and bank.
                ' A 300 row takes an amount entry from 1000 to 700, or a count entry from 4 to 3.
                For l_j = 0 To l_iCnt - 1
                    If l_strDstCpt = l_objQuotaList(l_j).l_strCpte And l_strPayeurEm = l_objQuotaList(l_j).l_strPayeur And l_strBanqueEm = l_objQuotaList(l_j).l_strBanque Then
                        If l_objQuotaList(l_j).l_iType = 0 Then
                            l_objQuotaList(l_j).l_fToReach = l_objQuotaList(l_j).l_fToReach - 1
                        Else
                            l_objQuotaList(l_j).l_fToReach = l_objQuotaList(l_j).l_fToReach - l_dData
                        End If
                        Exit For
                    End If
                Next


                l_objSet2.MoveNext()
            End While

            l_objSet2.Close()
            l_objSet2 = Nothing

            l_strSQL = "Select (Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & "2.AMOUNT   " &
                       "			WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & "2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0  " &
                       "			ELSE " & VT_TEMP() & "2.AMOUNT / COURS_DEVISE_WEB.COURS  " &
                       "		END) as AMOUNT, IDTRSVIR, E.AS_TRANSITION AS BNK_TRANSITION, BANKEMET,  (case WHEN VIR_TYPE=6 THEN " & VT_TEMP() & "2.PAYE ELSE " & VT_TEMP() & "2.PAYEUR END) as PAYEUR" &
                       " FROM " & VT_TEMP() & " " & VT_TEMP() & "2 " &
                       "        left outer join COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME " &
                       "         left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & "2.VPNAME " &
                       "         left outer join ENTITE E on E.VPNAME=" & VT_TEMP() & "2.BANKEMET " &
                       " where " & VT_TEMP() & "2.STATUS = 12 and " & VT_TEMP() & "2.VIR_TYPE=? and " & VT_TEMP() & "2.IDBATCH=? and " & VT_TEMP() & "2.ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE=" & VT_TEMP() & "2.ACCT_FROM and C.AS_TRANSITION_CPTE=1) order by AMOUNT desc"
            ' Same pending-row query as in DoParPool, bound the same way: VIR_TYPE first, then
            ' IDBATCH.
            l_objCmd.CommandText = l_strSQL
            l_objCmd.Parameters.Append(l_objCmd.CreateParameter("VIR_TYPE", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, m_VirType))
            l_objCmd.Parameters.Append(l_objCmd.CreateParameter("IDBATCH", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, p_iIDBATCH))
            l_objSet2 = l_objCmd.Execute
            l_objCmd.Parameters.Delete("IDBATCH")
            l_objCmd.Parameters.Delete("VIR_TYPE")

            While l_objSet2.EOF = False
                l_iIDTRSVIR = l_objSet2.Fields("IDTRSVIR").Value

                ' As in DoParPool, a missing bank is treated as replaceable, and otherwise ENTITE
                ' decides.
                If Not Convert.IsDBNull(l_objSet2.Fields("BANKEMET").Value) Then
                    l_iBnkTransit = l_objSet2.Fields("BNK_TRANSITION").Value

                    l_strBanqueEm = CStr(l_objSet2.Fields("BANKEMET").Value).Trim
                Else
                    l_iBnkTransit = 1
                    l_strBanqueEm = ""
                End If

                l_strPayeurEm = CStr(l_objSet2.Fields("PAYEUR").Value).Trim
                l_dData = CDbl(l_objSet2.Fields("AMOUNT").Value)

                l_strDstBnk = ""
                l_strDstCpt = ""
                l_iDstCpt = -1
                ' First fit: the first entry of the payer, in PRIORITY order, that still has quota
                ' left wins. With a count entry at 3 before an amount entry at 5000, rows of 4000,
                ' 2500 and 1000 fill the count entry, and a 700 row then goes to the amount entry,
                ' leaving 4300.
                For l_j = 0 To l_iCnt - 1
                    If l_strPayeurEm = l_objQuotaList(l_j).l_strPayeur And
                        (l_iBnkTransit = 1 Or (l_iBnkTransit = 0 And l_objQuotaList(l_j).l_strBanque = l_strBanqueEm)) Then

                        ' Only a positive remainder qualifies, but a single row may overshoot it:
                        ' a 4000 row on an amount entry with 1000 left leaves -3000, and the entry
                        ' is skipped from then on.
                        If l_objQuotaList(l_j).l_fToReach > 0 Then
                            l_strDstCpt = l_objQuotaList(l_j).l_strCpte
                            l_strDstBnk = l_objQuotaList(l_j).l_strBanque

                            l_iDstCpt = l_j
                            Exit For
                        End If
                    End If
                Next

                ' And binds tighter than Or, so the row is skipped whenever no destination was
                ' found, and it stays at STATUS=12.
                If l_strDstBnk = "" And l_strDstCpt = "" Or l_iDstCpt = -1 Then
                    l_objSet2.MoveNext()
                    Continue While
                End If

                l_strSQL = "update " & VT_TEMP() & " set REPARTI=1,STATUS=666"
                l_strSQL = l_strSQL & ",ACCT_FROM='" & SqlText(l_strDstCpt) & "' "
                ' The bank is rewritten only when it was replaceable; a kept bank already matches
                ' the entry.
                If l_iBnkTransit = 1 Then
                    l_strSQL = l_strSQL & ",BANKEMET='" & SqlText(l_strDstBnk) & "' "
                End If
                l_strSQL = l_strSQL & " where STATUS=12 and IDTRSVIR=" & CStr(l_iIDTRSVIR)
                l_objCmd.CommandText = l_strSQL
                l_objCmd.Execute()

                ' Charges the chosen entry the same way as the first pass, so later rows see the
                ' new remainder.
                If l_objQuotaList(l_iDstCpt).l_iType = 0 Then
                    l_objQuotaList(l_iDstCpt).l_fToReach = l_objQuotaList(l_iDstCpt).l_fToReach - 1
                Else
                    l_objQuotaList(l_iDstCpt).l_fToReach = l_objQuotaList(l_iDstCpt).l_fToReach - l_dData
                End If

                l_objSet2.MoveNext()
            End While

            l_objSet2.Close()
            l_objSet2 = Nothing

            l_objCmd = Nothing
            l_objSet = Nothing
            l_objSet2 = Nothing

        Catch e As Exception
            l_objCmd = Nothing
            l_objSet = Nothing
            l_objSet2 = Nothing
            RaiseComException(" [ 21901 ] " & e.Message)
        End Try

        DoParQuotas = True

    End Function


    Public Function DoIt(ByRef p_objConn As Connection,
                         ByVal p_iIDBATCH As Integer,
                         ByVal p_strVPNAme As String) As Boolean

        ' Returns False only when a strategy reported a data problem through SetError. An unknown
        ' type returns True without touching the table, and database errors arrive as exceptions.
        If m_RegleType = 1 Then
            DoIt = DoParCat(p_objConn, p_iIDBATCH)
        ElseIf m_RegleType = 2 Then
            DoIt = DoParDevise(p_objConn, p_iIDBATCH)
        ElseIf m_RegleType = 3 Then
            DoIt = DoParMontant(p_objConn, p_iIDBATCH, p_strVPNAme)
        ElseIf m_RegleType = 4 Then
            DoIt = DoParPayeur(p_objConn, p_iIDBATCH)
        ElseIf m_RegleType = 5 Then
            DoIt = DoParBanquePaye(p_objConn, p_iIDBATCH)
        ElseIf m_RegleType = 6 Then
            DoIt = DoParDateOp(p_objConn, p_iIDBATCH)
        ElseIf m_RegleType = 7 Then
            ' Types 3, 7 and 9 also need p_strVPNAme to find the reference currency. Types 7 and 9
            ' take their destinations from the objective tables rather than from m_Affectations.
            DoIt = DoParPool(p_objConn, p_iIDBATCH, p_strVPNAme)
        ElseIf m_RegleType = 8 Then
            DoIt = DoParPaysPayeDev(p_objConn, p_iIDBATCH)
        ElseIf m_RegleType = 9 Then
            DoIt = DoParQuotas(p_objConn, p_iIDBATCH, p_strVPNAme)
        Else
            DoIt = True
        End If

    End Function

    Public Function LoadFromDatabase(ByRef p_objConn As Connection,
                                     ByVal p_iVirType As Integer,
                                     ByVal p_iIDREG As Integer,
                                     ByVal p_iRegType As Integer) As Boolean

        ' Sets the rule and transfer types, then builds m_Affectations from the rule's
        ' RP_SCHEMA_REGLE_AFF rows, loading each one through its own MyRPRegleAffectation. It
        ' returns False as soon as one assignment fails to load and throws 21001 on a database
        ' error.
        Dim l_objCmd As Command
        Dim l_objSet As Recordset
        Dim l_strSQL As String
        Dim l_i As Integer
        Dim l_iIDAFF As Integer
        Dim l_Cnt As Integer

        l_objSet = Nothing
        l_objCmd = New Command

        ' Set before the Try, so these change even when the load fails afterwards.
        m_RegleType = p_iRegType
        m_VirType = p_iVirType

        Try

            l_objCmd.ActiveConnection = p_objConn

            ' Counting first lets the array be sized once before the rows are read.
            l_strSQL = "select count(IDAFF) as cnt from RP_SCHEMA_REGLE_AFF where IDREG=" & p_iIDREG
            l_objCmd.CommandText = l_strSQL
            l_objSet = l_objCmd.Execute

            If l_objSet.EOF = False Then
                l_Cnt = l_objSet.Fields("cnt").Value
            Else
                l_Cnt = 0
            End If

            l_objSet.Close()
            l_objSet = Nothing

            ' -1 marks an empty rule, so the loops in the Do methods then do nothing.
            m_iAffectations = -1

            If l_Cnt > 0 Then

                m_iAffectations = l_Cnt - 1
                ' With a count of 3 the array gets indices 0 to 2. Preserve keeps any elements
                ' that fall inside that range from an earlier load.
                ReDim Preserve m_Affectations(0 To m_iAffectations)

                l_i = 0
                ' This ORDER BY sets the assignment priority for the Do methods: by payer, then
                ' IDNUM for type 1, IDSTR for type 2, or operator and bounds for types 3 and 4.
                ' Other types are ordered by payer only.
                l_strSQL = "select IDAFF from RP_SCHEMA_REGLE_AFF where IDREG=" & p_iIDREG & " order by PAYEUR"

                If m_RegleType = 1 Then
                    l_strSQL = l_strSQL & ",IDNUM"
                ElseIf m_RegleType = 2 Then
                    l_strSQL = l_strSQL & ",IDSTR"
                ElseIf m_RegleType = 3 Or m_RegleType = 4 Then
                    l_strSQL = l_strSQL & ",CMP_OP,CMP_F1,CMP_F2"
                End If

                l_objCmd.CommandText = l_strSQL
                l_objSet = l_objCmd.Execute

                While l_objSet.EOF = False

                    l_iIDAFF = l_objSet.Fields("IDAFF").Value
                    m_Affectations(l_i) = New MyRPRegleAffectation

                    ' Each child gets the same types and rule id plus its own IDAFF. A False
                    ' result stops the load with m_iAffectations already at the full count and the
                    ' later slots still empty.
                    If m_Affectations(l_i).LoadFromDatabase(p_objConn, p_iVirType, p_iIDREG, p_iRegType, l_iIDAFF) = False Then
                        l_objSet.Close()
                        l_objSet = Nothing
                        LoadFromDatabase = False
                        Exit Function
                    End If

                    l_i = l_i + 1
                    l_objSet.MoveNext()

                End While

                l_objSet.Close()
                l_objSet = Nothing

            End If

            l_objSet = Nothing
            l_objCmd = Nothing

        Catch e As Exception

            l_objCmd = Nothing
            l_objSet = Nothing

            RaiseComException(" [ 21001 ] " & e.Message)

        End Try

        LoadFromDatabase = True

    End Function

End Class
