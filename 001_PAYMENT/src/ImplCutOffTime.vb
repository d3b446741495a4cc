Imports System.Runtime.InteropServices

''' <summary>
''' Computes execution dates (OP_DATE) and value dates (VAL_DATE) for VIR and VIR_TMP rows. A
''' starting date is passed through calendar checks, a bank cut-off check and category conditions,
''' and the result is written back with SQL. The public Imp methods open their own connection on
''' Dsn_Fi and report errors through RaiseComException with a numbered prefix. The underscore
''' methods work on a connection the caller has already opened. Each method that computes a date
''' loads or receives a GestionDate for Entity_Name, and its control flags decide which checks run.
''' </summary>
Public Class ImplCutOffTime
    Inherits BASE

    <DllImport("kernel32.dll", EntryPoint:="GetThreadLocale", CharSet:=CharSet.Auto)>
    Private Shared Function GetThreadLocale() As Integer
    End Function

    '++++++++++++++++++
    'Charger calendrier
    '++++++++++++++++++
    Public m_MyCalendriers As CalendrierLoaded = New CalendrierLoaded
    ''' <summary>
    ''' Looks pCalName up in m_MyCalendriers first. Only when Find reports False is pCal loaded from
    ''' the connection and registered under that name. Rows whose bank or currency has no calendar
    ''' arrive here with an empty name and take the same path as any other name.
    ''' </summary>
    Public Function LoadCalendrier(ByRef pConnection As ADODB.Connection, ByVal pCalName As String, ByRef pCal As Calendrier) As Boolean
        If m_MyCalendriers.Find(pCalName, pCal) = False Then
            pCal.Load(pConnection, pCalName)
            m_MyCalendriers.Add(pCalName, pCal)
        End If
        ' Returns True whenever it completes, whether or not the cache held the calendar, so
        ' callers never branch on this result.
        LoadCalendrier = True
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'ImpCalculDateExecutionBatch
    '-------------------------
    'Calcul date execution => op_date
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Public Function ImpCalculDateExecutionBatch(ByRef p_IDBATCH As Integer) As Boolean
        ' Recomputes OP_DATE for every VIR row of batch p_IDBATCH on a connection it opens and
        ' closes itself. Only rows whose date _DoCalculCutOffTime reports as changed are written
        ' back. Unlike the by-where and single-VIR paths, no STATUS_VIR entry is added for the
        ' change. Returns True when the loop completes; errors raised here carry code 26101.
        Dim MyConnection As ADODB.Connection = New ADODB.Connection
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim MyRS As ADODB.Recordset = Nothing
        Dim Sql As String
        Dim GestDate As GestionDate = New GestionDate
        Dim CutOffTime As CutOffTimeRef = New CutOffTimeRef

        Dim l_IDTRSVIR As Integer
        Dim l_OP_DATE As Date
        Dim l_VIR_TYPE As Integer
        Dim l_BANK As String
        Dim l_DEVISE As String
        Dim l_BANK_CAL As String
        Dim l_DEVISE_CAL As String

        Try

            ' The cursor location is set before Open. It makes the selection a client-side
            ' recordset, which the loop walks while issuing updates through the same connection.
            MyConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            MyConnection.Open(Dsn_Fi)
            InitConnection(MyConnection)
            InitCommand(MyCmd, True)
            MyCmd.ActiveConnection = MyConnection

            ' Loaded once for the whole batch. Its m_iControleCalendriersVir and
            ' m_iControleCutOffTimeVir flags decide, in _DoCalculCutOffTime, whether calendar and
            ' cut-off checks run for each row.
            GestDate.Load(MyConnection, Entity_Name)

            ' Left outer joins keep each VIR row even when its issuing bank has no ENTITE row or
            ' calendar, or its currency has no DEVISE row or calendar; those cases return NULL
            ' calendar names. The rtrim comparisons let padded values on either side match.
            ' p_IDBATCH is an Integer, so it is appended as plain digits.
            Sql = "select VIR.IDTRSVIR,VIR.VIR_TYPE,VIR.OP_DATE,VIR.BANKEMET,VIR.CURRENCY_AMOUNT," & _
                  "BANK_CAL.NOM_CALENDRIER as BANK_CAL_NAME," & _
                  "DEV_CAL.NOM_CALENDRIER as DEV_CAL_NAME " & _
                  "from VIR " & _
                  "left outer join ENTITE on {fn rtrim(ENTITE.VPNAME)}={fn rtrim(VIR.BANKEMET)} " & _
                  "left outer join CAL BANK_CAL on {fn rtrim(BANK_CAL.NOM_CALENDRIER)}={fn rtrim(ENTITE.CAL)} " & _
                  "left outer join DEVISE on {fn rtrim(DEVISE.DEVISE)}={fn rtrim(VIR.CURRENCY_AMOUNT)} " & _
                  "left outer join CAL DEV_CAL on {fn rtrim(DEV_CAL.NOM_CALENDRIER)}={fn rtrim(DEVISE.CAL)} " & _
                  " where IDBATCH = " & p_IDBATCH
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()

            ' Rows are handled one at a time: the cut-off reference is loaded, the date computed
            ' and, if changed, written before moving to the next row.
            Do While MyRS.EOF = False
                l_IDTRSVIR = MyRS.Fields("IDTRSVIR").Value
                l_OP_DATE = MyRS.Fields("OP_DATE").Value
                l_VIR_TYPE = MyRS.Fields("VIR_TYPE").Value
                ' BANKEMET and CURRENCY_AMOUNT go through CStr without a DBNull test, so this
                ' selection expects both on every row. Trim strips the padding that the rtrim
                ' joins tolerate.
                l_BANK = CStr(MyRS.Fields("BANKEMET").Value).Trim
                l_DEVISE = CStr(MyRS.Fields("CURRENCY_AMOUNT").Value).Trim
                ' A NULL calendar name, meaning no matching entity, currency or calendar, becomes
                ' an empty string that is passed on like any other name.
                If Not Convert.IsDBNull(MyRS.Fields("BANK_CAL_NAME").Value) Then
                    l_BANK_CAL = CStr(MyRS.Fields("BANK_CAL_NAME").Value).Trim
                Else
                    l_BANK_CAL = ""
                End If
                If Not Convert.IsDBNull(MyRS.Fields("DEV_CAL_NAME").Value) Then
                    l_DEVISE_CAL = CStr(MyRS.Fields("DEV_CAL_NAME").Value).Trim
                Else
                    l_DEVISE_CAL = ""
                End If


                ' The same CutOffTimeRef object is reloaded from each row's own IDTRSVIR before
                ' the calculation, so it never carries the previous row's reference into the next
                ' one.
                CutOffTime.LoadByVIR(MyConnection, l_IDTRSVIR)

                ' l_OP_DATE goes in by reference and holds the adjusted date afterwards. It is
                ' written to VIR only when the calculation reports a change.
                If _
                    _DoCalculCutOffTime(MyConnection, l_VIR_TYPE, l_OP_DATE, l_BANK, l_BANK_CAL, l_DEVISE, l_DEVISE_CAL, _
                                        GestDate, CutOffTime) = True Then
                    _UpdateVirOpDate(MyConnection, l_IDTRSVIR, l_OP_DATE)
                End If

                MyRS.MoveNext()
            Loop
            MyRS.Close()
            MyRS = Nothing

            MyConnection.Close()

            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If

            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

            Sql = Nothing

            ' Reached only when every selected row was processed. An empty batch also returns True
            ' without any write.
            Return True

        Catch ex As Exception
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If

            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

            ' The message is prefixed with the method's code so the caller can tell which entry
            ' point failed.
            RaiseComException(" [ 26101 ] " & ex.Message)
        End Try

        ' Reached only after the Catch has run, because the Try always returns True on its normal
        ' path.
        Return False

    End Function


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'ImpCalculDateExecutionVirByWhere
    '-----------------------------------
    'Calcul date execution => op_date
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function ImpCalculDateExecutionVirByWhere(ByRef p_SQLRequestWhere As String) As Boolean
        ' Opens a connection, delegates to _CalculDateExecutionVirByWhere with the caller's WHERE
        ' text unchanged, then closes it. Returns the inner result; code 26102 marks errors seen
        ' at this level.
        Dim MyConnection As ADODB.Connection = New ADODB.Connection
        Try
            ' Preset to False so that only a True result from the inner method turns it True.
            ImpCalculDateExecutionVirByWhere = False

            MyConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            MyConnection.Open(Dsn_Fi)
            InitConnection(MyConnection)

            If _CalculDateExecutionVirByWhere(MyConnection, p_SQLRequestWhere) = True Then
                ImpCalculDateExecutionVirByWhere = True
            End If
            MyConnection.Close()

            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

            Return ImpCalculDateExecutionVirByWhere
        Catch ex As Exception
            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If
            RaiseComException(" [ 26102 ] " & ex.Message)
        End Try
        Return False

    End Function


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'ImpCalculDateExecutionVirTmpByWhere
    '-----------------------------------
    'Calcul date execution => op_date
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function ImpCalculDateExecutionVirTmpByWhere(ByRef p_SQLRequestWhere As String) As Boolean
        ' Connection wrapper around _CalculDateExecutionVirTmpByWhere for staged VIR_TMP rows. It
        ' follows the same open, delegate and close sequence as the VIR version, with code 26103
        ' for errors seen here.
        Dim MyConnection As ADODB.Connection = New ADODB.Connection
        Try
            ImpCalculDateExecutionVirTmpByWhere = False

            MyConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            MyConnection.Open(Dsn_Fi)
            InitConnection(MyConnection)

            If _CalculDateExecutionVirTmpByWhere(MyConnection, p_SQLRequestWhere) = True Then
                ImpCalculDateExecutionVirTmpByWhere = True
            End If
            MyConnection.Close()

            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

            Return ImpCalculDateExecutionVirTmpByWhere
        Catch ex As Exception
            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If
            RaiseComException(" [ 26103 ] " & ex.Message)
        End Try
        Return False

    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'CalculDateExecutionVirByWhere
    '------------------------------
    'Calcul date execution => op_date
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function _CalculDateExecutionVirByWhere(ByRef pConnection As ADODB.Connection, ByRef p_SQLRequestWhere As String) As Boolean
        ' Same per-row calculation as the batch method, but the selection is any WHERE text. Each
        ' changed row also gets a STATUS_VIR entry right after its OP_DATE is updated. The command
        ' is bound to the caller's connection, which this method never closes.
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim MyRS As ADODB.Recordset = Nothing
        Dim Sql As String
        Dim GestDate As GestionDate = New GestionDate
        Dim CutOffTime As CutOffTimeRef = New CutOffTimeRef

        Dim l_IDTRSVIR As Integer
        Dim l_OP_DATE As Date
        Dim l_OLD_OP_DATE As Date
        Dim l_VIR_TYPE As Integer
        Dim l_BANK As String
        Dim l_DEVISE As String
        Dim l_BANK_CAL As String
        Dim l_DEVISE_CAL As String

        Try


            InitCommand(MyCmd, True)
            MyCmd.ActiveConnection = pConnection

            ' Loaded once before the query. Every row below is judged against the same control
            ' flags.
            GestDate.Load(pConnection, Entity_Name)

            ' p_SQLRequestWhere becomes the whole WHERE clause. It can therefore refer to VIR and
            ' to the joined ENTITE, DEVISE, BANK_CAL and DEV_CAL aliases.
            Sql = "select VIR.IDTRSVIR,VIR.VIR_TYPE,VIR.OP_DATE,VIR.BANKEMET,VIR.CURRENCY_AMOUNT," & _
                  "BANK_CAL.NOM_CALENDRIER as BANK_CAL_NAME," & _
                  "DEV_CAL.NOM_CALENDRIER as DEV_CAL_NAME " & _
                  "from VIR " & _
                  "left outer join ENTITE on {fn rtrim(ENTITE.VPNAME)}={fn rtrim(VIR.BANKEMET)} " & _
                  "left outer join CAL BANK_CAL on {fn rtrim(BANK_CAL.NOM_CALENDRIER)}={fn rtrim(ENTITE.CAL)} " & _
                  "left outer join DEVISE on {fn rtrim(DEVISE.DEVISE)}={fn rtrim(VIR.CURRENCY_AMOUNT)} " & _
                  "left outer join CAL DEV_CAL on {fn rtrim(DEV_CAL.NOM_CALENDRIER)}={fn rtrim(DEVISE.CAL)} " & _
                  " where " & p_SQLRequestWhere
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()

            Do While MyRS.EOF = False
                l_IDTRSVIR = MyRS.Fields("IDTRSVIR").Value
                l_OP_DATE = MyRS.Fields("OP_DATE").Value
                ' The original date is kept because l_OP_DATE is overwritten by
                ' _DoCalculCutOffTime, and the status insert receives both values.
                l_OLD_OP_DATE = l_OP_DATE
                l_VIR_TYPE = MyRS.Fields("VIR_TYPE").Value
                l_BANK = CStr(MyRS.Fields("BANKEMET").Value).Trim
                l_DEVISE = CStr(MyRS.Fields("CURRENCY_AMOUNT").Value).Trim
                If Not Convert.IsDBNull(MyRS.Fields("BANK_CAL_NAME").Value) Then
                    l_BANK_CAL = CStr(MyRS.Fields("BANK_CAL_NAME").Value).Trim
                Else
                    l_BANK_CAL = ""
                End If
                If Not Convert.IsDBNull(MyRS.Fields("DEV_CAL_NAME").Value) Then
                    l_DEVISE_CAL = CStr(MyRS.Fields("DEV_CAL_NAME").Value).Trim
                Else
                    l_DEVISE_CAL = ""
                End If

                ' Reloaded per row from the VIR's id so each row is checked against its own
                ' cut-off reference.
                CutOffTime.LoadByVIR(pConnection, l_IDTRSVIR)
                If _
                    _DoCalculCutOffTime(pConnection, l_VIR_TYPE, l_OP_DATE, l_BANK, l_BANK_CAL, l_DEVISE, l_DEVISE_CAL, _
                                        GestDate, CutOffTime) = True Then
                    ' The VIR update comes first and the status entry records the same new date,
                    ' so the history matches what was stored.
                    _UpdateVirOpDate(pConnection, l_IDTRSVIR, l_OP_DATE)
                    _InsertStatusVirOpDateChange(pConnection, l_IDTRSVIR, l_OP_DATE, l_OLD_OP_DATE)
                End If

                MyRS.MoveNext()
            Loop
            MyRS.Close()
            MyRS = Nothing

            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If

            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            Sql = Nothing

            ' True means the loop finished. It does not mean that any row changed.
            Return True

        Catch ex As Exception
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            ' Errors here use code 26104, the same code used by
            ' _CalculDateExecutionEtValeurVirByWhere.
            RaiseComException(" [ 26104 ] " & ex.Message)
        End Try

        Return False
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'CalculDateExecutionVirTmpByWhere
    '--------------------------------
    'Calcul date execution => op_date des VIR_TMP
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function _CalculDateExecutionVirTmpByWhere(ByRef pConnection As ADODB.Connection, ByRef p_SQLRequestWhere As String) As Boolean
        ' Recomputes OP_DATE on staged VIR_TMP rows, grouped by their distinct type, category,
        ' bank, currency and date. One UPDATE is issued per group instead of one per row. The
        ' cut-off reference is found from those key values with LoadByUnique, because no VIR id is
        ' selected here. No status entries are written for VIR_TMP.
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim MyRS As ADODB.Recordset = Nothing
        Dim Sql As String
        Dim GestDate As GestionDate = New GestionDate
        Dim CutOffTime As CutOffTimeRef = New CutOffTimeRef

        Dim l_OP_DATE As Date
        Dim l_VIR_TYPE As Integer
        Dim l_IDCAT As Integer
        Dim l_BANK As String
        Dim l_DEVISE As String
        Dim l_BANK_CAL As String
        Dim l_DEVISE_CAL As String

        Try

            ' Loaded before anything else because its flags decide whether the query is needed at
            ' all.
            GestDate.Load(pConnection, Entity_Name)

            ' With both controls at 0, _DoCalculCutOffTime skips the calendars, leaves at its
            ' cut-off branch and returns False, so no date could change. Returning True here skips
            ' the query entirely.
            If GestDate.m_iControleCalendriersVir = 0 And GestDate.m_iControleCutOffTimeVir = 0 Then
                Return True
            End If


            InitCommand(MyCmd, True)
            MyCmd.ActiveConnection = pConnection

            ' DISTINCT collapses rows sharing type, category, date, bank, currency and calendar
            ' names into one. Each combination is computed once, and the UPDATE below applies the
            ' result to all rows of that combination.
            Sql = "select distinct VIR_TMP.VIR_TYPE,VIR_TMP.IDCAT,VIR_TMP.OP_DATE,VIR_TMP.BANKEMET,VIR_TMP.CURRENCY_AMOUNT," & _
                  "BANK_CAL.NOM_CALENDRIER as BANK_CAL_NAME," & _
                  "DEV_CAL.NOM_CALENDRIER as DEV_CAL_NAME " & _
                  "from VIR_TMP " & _
                  "left outer join ENTITE on {fn rtrim(ENTITE.VPNAME)}={fn rtrim(VIR_TMP.BANKEMET)} " & _
                  "left outer join CAL BANK_CAL on {fn rtrim(BANK_CAL.NOM_CALENDRIER)}={fn rtrim(ENTITE.CAL)} " & _
                  "left outer join DEVISE on {fn rtrim(DEVISE.DEVISE)}={fn rtrim(VIR_TMP.CURRENCY_AMOUNT)} " & _
                  "left outer join CAL DEV_CAL on {fn rtrim(DEV_CAL.NOM_CALENDRIER)}={fn rtrim(DEVISE.CAL)} " & _
                  " where " & p_SQLRequestWhere
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()

            Do While MyRS.EOF = False
                ' OP_DATE and IDCAT are read without a DBNull test, so every staged row in the
                ' selection is expected to carry both.
                l_OP_DATE = MyRS.Fields("OP_DATE").Value
                l_VIR_TYPE = MyRS.Fields("VIR_TYPE").Value
                l_IDCAT = MyRS.Fields("IDCAT").Value
                ' Staged rows may lack an issuing bank; a NULL becomes an empty string.
                ' CURRENCY_AMOUNT is still converted without a test.
                If Not Convert.IsDBNull(MyRS.Fields("BANKEMET").Value) Then
                    l_BANK = CStr(MyRS.Fields("BANKEMET").Value).Trim
                Else
                    l_BANK = ""
                End If
                l_DEVISE = CStr(MyRS.Fields("CURRENCY_AMOUNT").Value).Trim
                If Not Convert.IsDBNull(MyRS.Fields("BANK_CAL_NAME").Value) Then
                    l_BANK_CAL = CStr(MyRS.Fields("BANK_CAL_NAME").Value).Trim
                Else
                    l_BANK_CAL = ""
                End If
                If Not Convert.IsDBNull(MyRS.Fields("DEV_CAL_NAME").Value) Then
                    l_DEVISE_CAL = CStr(MyRS.Fields("DEV_CAL_NAME").Value).Trim
                Else
                    l_DEVISE_CAL = ""
                End If

                ' The reference is looked up by Entity_Name, type, category, bank and currency.
                ' The group carries no single VIR id to load it by.
                CutOffTime.LoadByUnique(pConnection, Entity_Name, l_VIR_TYPE, l_IDCAT, l_BANK, l_DEVISE)
                If _
                    _DoCalculCutOffTime(pConnection, l_VIR_TYPE, l_OP_DATE, l_BANK, l_BANK_CAL, l_DEVISE, l_DEVISE_CAL, _
                                        GestDate, CutOffTime) = True Then
                    ' The new date is written with its time forced to 00:00:00. The row filter
                    ' re-reads the original OP_DATE from the recordset with its full time, because
                    ' l_OP_DATE already holds the new value. Quotes in currency and bank are
                    ' doubled, so a bank O'N is sent as 'O''N'.
                    Sql = "UPDATE VIR_TMP SET OP_DATE=" & l_OP_DATE.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", _
                                                                             System.Globalization.DateTimeFormatInfo. _
                                                                                 InvariantInfo) & " where VIR_TYPE=" & _
                          l_VIR_TYPE & " and CURRENCY_AMOUNT='" & Replace(l_DEVISE, "'", "''") & "' and IDCAT=" & l_IDCAT & " and BANKEMET='" & _
                          Replace(l_BANK, "'", "''") & "' and OP_DATE=" & CDate(MyRS.Fields("OP_DATE").Value).ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo) & " and " & p_SQLRequestWhere
                    ' p_SQLRequestWhere is appended so only rows inside the caller's selection are
                    ' updated. This UPDATE has no joins, so the text must use only VIR_TMP columns
                    ' to be valid in both the query and this statement.
                    MyCmd.CommandText = Sql
                    MyCmd.Execute()

                End If

                MyRS.MoveNext()
            Loop
            MyRS.Close()
            MyRS = Nothing

            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If

            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            Sql = Nothing

            ' Returns True after all groups are processed, including when the selection is empty.
            Return True

        Catch ex As Exception
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            RaiseComException(" [ 26105 ] " & ex.Message)
        End Try

        Return False
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'ImpCalculDateExecutionVir
    '----------------------
    'Calcul date execution => op_date
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Function ImpCalculDateExecutionVir(ByRef p_IDVIR As Integer) As Boolean
        ' Wraps _CalculDateExecutionVir in a connection of its own and returns its result
        ' unchanged. Errors seen at this level carry code 26106.
        Dim MyConnection As ADODB.Connection = New ADODB.Connection
        Try

            MyConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            MyConnection.Open(Dsn_Fi)
            InitConnection(MyConnection)

            ' The result is captured before Close so that the connection is closed on the normal
            ' path whatever the inner method returned.
            Dim l_bRet As Boolean = _CalculDateExecutionVir(MyConnection, p_IDVIR)
            MyConnection.Close()

            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

            Return l_bRet

        Catch ex As Exception
            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

            RaiseComException(" [ 26106 ] " & ex.Message)
        End Try

        Return False
    End Function


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'CalculDateExecutionVir
    '----------------------
    'Calcul date execution => op_date
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function _CalculDateExecutionVir(ByRef p_oConn As ADODB.Connection, ByRef p_IDVIR As Integer) As Boolean
        ' Single-row version of the execution-date calculation. It loads the settings and the
        ' VIR's cut-off reference, reads the row, computes the new OP_DATE and, when it changed,
        ' updates VIR and adds a STATUS_VIR entry. The connection belongs to the caller.
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim MyRS As ADODB.Recordset = Nothing
        Dim Sql As String
        Dim GestDate As GestionDate = New GestionDate
        Dim CutOffTime As CutOffTimeRef = New CutOffTimeRef

        Dim l_OP_DATE As Date
        Dim l_OLD_OP_DATE As Date
        Dim l_VIR_TYPE As Integer
        Dim l_BANK As String
        Dim l_DEVISE As String
        Dim l_BANK_CAL As String
        Dim l_DEVISE_CAL As String

        Try

            MyCmd.ActiveConnection = p_oConn


            GestDate.Load(p_oConn, Entity_Name)
            ' Loaded by the VIR id before the row is read, so it is ready for the one calculation
            ' below.
            CutOffTime.LoadByVIR(p_oConn, p_IDVIR)

            ' The same joins as the batch query, filtered on one IDTRSVIR, supply the calendar
            ' names that belong to this VIR's bank and currency.
            Sql = "select VIR.VIR_TYPE,VIR.OP_DATE,VIR.BANKEMET,VIR.CURRENCY_AMOUNT," & _
                  "BANK_CAL.NOM_CALENDRIER as BANK_CAL_NAME," & _
                  "DEV_CAL.NOM_CALENDRIER as DEV_CAL_NAME " & _
                  "from VIR " & _
                  "left outer join ENTITE on {fn rtrim(ENTITE.VPNAME)}={fn rtrim(VIR.BANKEMET)} " & _
                  "left outer join CAL BANK_CAL on {fn rtrim(BANK_CAL.NOM_CALENDRIER)}={fn rtrim(ENTITE.CAL)} " & _
                  "left outer join DEVISE on {fn rtrim(DEVISE.DEVISE)}={fn rtrim(VIR.CURRENCY_AMOUNT)} " & _
                  "left outer join CAL DEV_CAL on {fn rtrim(DEV_CAL.NOM_CALENDRIER)}={fn rtrim(DEVISE.CAL)} " & _
                  " where IDTRSVIR=" & p_IDVIR
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()

            ' IDTRSVIR identifies one row, so only the first record is examined.
            If MyRS.EOF = False Then
                l_OP_DATE = MyRS.Fields("OP_DATE").Value
                ' The date as read is kept for the status entry, since the calculation overwrites
                ' l_OP_DATE.
                l_OLD_OP_DATE = l_OP_DATE
                l_VIR_TYPE = MyRS.Fields("VIR_TYPE").Value
                l_BANK = CStr(MyRS.Fields("BANKEMET").Value).Trim
                l_DEVISE = CStr(MyRS.Fields("CURRENCY_AMOUNT").Value).Trim
                If Not Convert.IsDBNull(MyRS.Fields("BANK_CAL_NAME").Value) Then
                    l_BANK_CAL = CStr(MyRS.Fields("BANK_CAL_NAME").Value).Trim
                Else
                    l_BANK_CAL = ""
                End If
                If Not Convert.IsDBNull(MyRS.Fields("DEV_CAL_NAME").Value) Then
                    l_DEVISE_CAL = CStr(MyRS.Fields("DEV_CAL_NAME").Value).Trim
                Else
                    l_DEVISE_CAL = ""
                End If


                If _
                    _DoCalculCutOffTime(p_oConn, l_VIR_TYPE, l_OP_DATE, l_BANK, l_BANK_CAL, l_DEVISE, l_DEVISE_CAL, _
                                        GestDate, CutOffTime) = True Then

                    _UpdateVirOpDate(p_oConn, p_IDVIR, l_OP_DATE)
                    _InsertStatusVirOpDateChange(p_oConn, p_IDVIR, l_OP_DATE, l_OLD_OP_DATE)
                End If
            Else
                ' A missing row is reported with code 26107, the same code used by this method's
                ' Catch.
                RaiseComException(" [ 26107 ] No VIR with IDTRSVIR=" & p_IDVIR)
            End If

            MyRS.Close()
            MyRS = Nothing

            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If

            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            Sql = Nothing

            ' True means the row was processed, not that its date changed.
            Return True

        Catch ex As Exception
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            RaiseComException(" [ 26107 ] " & ex.Message)
        End Try

        Return False
    End Function
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'CalculCutOffTime
    '----------------------
    'Calcul date execution => op_date
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function ImpCalculCutOffTime(ByRef p_VIR_TYPE As Integer, _
                                 ByRef p_IDCAT As Integer, _
                                 ByRef p_OP_DATE As Date, _
                                 ByRef p_BANK As String, _
                                 ByRef p_DEVISE As String) As Boolean
        ' Computes an execution date for values that need not exist as a VIR row. The caller gives
        ' type, category, bank, currency and a starting date, and p_OP_DATE, passed by reference
        ' down into _DoCalculCutOffTime, carries the adjusted date back. Nothing is written to the
        ' database.
        Dim MyConnection As ADODB.Connection = New ADODB.Connection
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim MyRS As ADODB.Recordset = Nothing
        Dim Sql As String
        Dim GestDate As GestionDate = New GestionDate
        Dim CutOffTime As CutOffTimeRef = New CutOffTimeRef
        Dim BankCal As Calendrier = New Calendrier
        Dim DevCal As Calendrier = New Calendrier
        Dim l_BANK_CAL As String
        Dim l_DEVISE_CAL As String

        Try
            ' Stays False unless _DoCalculCutOffTime reports a change, including when an error is
            ' raised first.
            ImpCalculCutOffTime = False
            ' Empty calendar names are the values used when ENTITE or DEVISE has no calendar set.
            l_BANK_CAL = ""
            l_DEVISE_CAL = ""

            MyConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            MyConnection.Open(Dsn_Fi)
            InitConnection(MyConnection)
            InitCommand(MyCmd, True)
            MyCmd.ActiveConnection = MyConnection

            GestDate.Load(MyConnection, Entity_Name)

            ' Found by Entity_Name, type, category, bank and currency, matching how the staged-row
            ' path finds its reference.
            CutOffTime.LoadByUnique(MyConnection, Entity_Name, p_VIR_TYPE, p_IDCAT, p_BANK, p_DEVISE)


            ' The bank's calendar name is looked up on its own instead of through joins. Rows with
            ' a NULL CAL are excluded, so an empty result leaves the name empty. Quotes in the
            ' bank name are doubled for the SQL literal.
            Sql = "select CAL from ENTITE where ENTITE.VPNAME='" & Replace(p_BANK, "'", "''") & "' and CAL is not null"
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()
            If MyRS.EOF = False Then
                l_BANK_CAL = CStr(MyRS.Fields("CAL").Value).Trim
            End If

            MyRS.Close()
            MyRS = Nothing

            ' Same lookup for the currency's calendar; the recordset is closed before reuse of
            ' MyRS.
            Sql = "select CAL from DEVISE where DEVISE.DEVISE='" & Replace(p_DEVISE, "'", "''") & "' and CAL is not null"
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()
            If MyRS.EOF = False Then
                l_DEVISE_CAL = CStr(MyRS.Fields("CAL").Value).Trim
            End If

            MyRS.Close()
            MyRS = Nothing

            ' The calendar names found above and the caller's starting date feed the shared
            ' calculation.
            If _
                _DoCalculCutOffTime(MyConnection, p_VIR_TYPE, p_OP_DATE, p_BANK, l_BANK_CAL, p_DEVISE, l_DEVISE_CAL, _
                                    GestDate, CutOffTime) = True Then
                ImpCalculCutOffTime = True
            End If

            MyConnection.Close()

            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

            Sql = Nothing

        Catch ex As Exception
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If
            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

            RaiseComException(" [ 26108 ] " & ex.Message)
        End Try
    End Function
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Function ImpCalculCutOffTimeFull
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function ImpCalculCutOffTimeFull(ByRef p_VIR_TYPE As Integer, _
                                     ByRef p_IDCAT As Integer, _
                                     ByRef p_OP_DATE As Date, _
                                     ByRef p_BANK As String, _
                                     ByRef p_BANK_CAL As String, _
                                     ByRef p_DEVISE As String, _
                                     ByRef p_DEVISE_CAL As String) As Boolean
        ' Same as ImpCalculCutOffTime, except that the caller supplies both calendar names, so no
        ' ENTITE or DEVISE lookups are made. The names are used as given, without Trim. p_OP_DATE
        ' carries the adjusted date back, and the result is True only when _DoCalculCutOffTime
        ' reports a change; errors use code 26109.
        Dim MyConnection As ADODB.Connection = New ADODB.Connection
        Dim GestDate As GestionDate = New GestionDate
        Dim CutOffTime As CutOffTimeRef = New CutOffTimeRef
        Dim BankCal As Calendrier = New Calendrier
        Dim DevCal As Calendrier = New Calendrier

        Try
            ImpCalculCutOffTimeFull = False

            MyConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            MyConnection.Open(Dsn_Fi)
            InitConnection(MyConnection)

            GestDate.Load(MyConnection, Entity_Name)

            ' The reference is loaded from the caller's key values, as no VIR row is involved.
            CutOffTime.LoadByUnique(MyConnection, Entity_Name, p_VIR_TYPE, p_IDCAT, p_BANK, p_DEVISE)

            If _
                _DoCalculCutOffTime(MyConnection, p_VIR_TYPE, p_OP_DATE, p_BANK, p_BANK_CAL, p_DEVISE, p_DEVISE_CAL, _
                                    GestDate, CutOffTime) = True Then
                ImpCalculCutOffTimeFull = True
            End If

            MyConnection.Close()
            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

        Catch ex As Exception
            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If
            RaiseComException(" [ 26109 ] " & ex.Message)
        End Try
    End Function
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'CalculDateValueFromExecuteDateVirTmpByWhere
    'Calcul date Valeur => val_date sur une selection
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Function _CalculDateValueFromExecuteDateVirTmpByWhere(ByRef pConnection As ADODB.Connection, ByRef p_SQLRequestWhere As String) As Boolean
        ' Derives VAL_DATE for staged VIR_TMP rows from their OP_DATE. Each distinct group of
        ' date, category, bank and bank calendar starts from its OP_DATE and passes through the
        ' category condition for that bank. The result is written to VAL_DATE of all rows in the
        ' group. Groups where _DoCalculDateValeur returns False keep their VAL_DATE.
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim MyRS As ADODB.Recordset = Nothing
        Dim Sql As String
        Dim GestDate As GestionDate = New GestionDate
        Dim CatCondition As CategorieCondition = New CategorieCondition
        Dim BankCal As Calendrier = New Calendrier

        Dim l_OP_DATE As Date
        Dim l_IDCAT As Integer
        Dim l_BANK As String
        Dim l_BANK_CAL As String

        Try

            GestDate.Load(pConnection, Entity_Name)

            InitCommand(MyCmd, True)
            MyCmd.ActiveConnection = pConnection

            ' Only the bank calendar is joined, since value dates are computed against the bank
            ' calendar alone.
            Sql = "select distinct VIR_TMP.OP_DATE,VIR_TMP.IDCAT,VIR_TMP.BANKEMET," & _
                  "BANK_CAL.NOM_CALENDRIER as BANK_CAL_NAME" & _
                  " from VIR_TMP " & _
                  "left outer join ENTITE on {fn rtrim(ENTITE.VPNAME)}={fn rtrim(VIR_TMP.BANKEMET)} " & _
                  "left outer join CAL BANK_CAL on {fn rtrim(BANK_CAL.NOM_CALENDRIER)}={fn rtrim(ENTITE.CAL)} " & _
                  " where " & p_SQLRequestWhere
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()

            ' Unlike the execution-date version there is no early exit. With value-date control
            ' off, _DoCalculDateValeur returns False for every group and nothing is written.
            Do While MyRS.EOF = False

                l_IDCAT = MyRS.Fields("IDCAT").Value
                l_OP_DATE = MyRS.Fields("OP_DATE").Value
                If Not Convert.IsDBNull(MyRS.Fields("BANKEMET").Value) Then
                    l_BANK = CStr(MyRS.Fields("BANKEMET").Value).Trim
                Else
                    l_BANK = ""
                End If
                If Not Convert.IsDBNull(MyRS.Fields("BANK_CAL_NAME").Value) Then
                    l_BANK_CAL = CStr(MyRS.Fields("BANK_CAL_NAME").Value).Trim
                Else
                    l_BANK_CAL = ""
                End If


                ' Both the bank calendar and the category condition depend on the group's bank and
                ' category, so both are loaded per group.
                LoadCalendrier(pConnection, l_BANK_CAL, BankCal)

                CatCondition.Load(pConnection, Entity_Name, l_IDCAT, l_BANK)

                ' l_OP_DATE is the starting value and holds the value date afterwards, so it no
                ' longer equals the execution date. The filter below re-reads OP_DATE from the
                ' recordset.
                If _DoCalculDateValeur(pConnection, l_OP_DATE, CatCondition, BankCal, GestDate) = True Then
                    ' The group is matched on category, bank and original OP_DATE with full time.
                    ' The caller's WHERE text is appended, so it must use only VIR_TMP columns to
                    ' fit both this UPDATE and the joined query.
                    Sql = "update VIR_TMP " & _
                          "set VAL_DATE =" & l_OP_DATE.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", _
                                                                System.Globalization.DateTimeFormatInfo. _
                                                                    InvariantInfo) & _
                          " where IDCAT=" & l_IDCAT & " and BANKEMET='" & Replace(l_BANK, "'", "''") & "' and OP_DATE=" & CDate(MyRS.Fields("OP_DATE").Value).ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo) & " and " & p_SQLRequestWhere

                    MyCmd.CommandText = Sql
                    MyCmd.Execute()
                End If

                MyRS.MoveNext()
            Loop
            MyRS.Close()
            MyRS = Nothing

            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            Sql = Nothing

            ' Returns True once all groups are processed, whether or not any VAL_DATE was written.
            Return True

        Catch ex As Exception
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If
            ' Errors here use code 26116.
            RaiseComException(" [ 26116 ] " & ex.Message)
        End Try

        Return False
    End Function
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'CalculDateValueVirByWhere
    'Calcul date Valeur => val_date sur une selection
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Function _CalculDateValueVirByWhere(ByRef pConnection As ADODB.Connection, ByRef p_SQLRequestWhere As String) As Boolean
        ' Per-row counterpart on VIR. Each selected row's value date is computed from its OP_DATE
        ' and written by IDTRSVIR. Rows where _DoCalculDateValeur returns False keep their stored
        ' VAL_DATE.
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim MyRS As ADODB.Recordset = Nothing
        Dim Sql As String
        Dim GestDate As GestionDate = New GestionDate
        Dim CatCondition As CategorieCondition = New CategorieCondition
        Dim BankCal As Calendrier = New Calendrier


        Dim l_IDTRSVIR As Integer
        Dim l_OP_DATE As Date
        Dim l_IDCAT As Integer
        Dim l_BANK As String
        Dim l_BANK_CAL As String

        Try

            InitCommand(MyCmd, True)
            MyCmd.ActiveConnection = pConnection

            GestDate.Load(pConnection, Entity_Name)


            ' The caller's WHERE text can use VIR and the joined ENTITE and BANK_CAL aliases.
            Sql = "select VIR.IDTRSVIR,VIR.OP_DATE,VIR.IDCAT,VIR.BANKEMET," & _
                  "BANK_CAL.NOM_CALENDRIER as BANK_CAL_NAME" & _
                  " from VIR " & _
                  "left outer join ENTITE on {fn rtrim(ENTITE.VPNAME)}={fn rtrim(VIR.BANKEMET)} " & _
                  "left outer join CAL BANK_CAL on {fn rtrim(BANK_CAL.NOM_CALENDRIER)}={fn rtrim(ENTITE.CAL)} " & _
                  " where " & p_SQLRequestWhere
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()

            Do While MyRS.EOF = False
                l_IDTRSVIR = MyRS.Fields("IDTRSVIR").Value
                l_IDCAT = MyRS.Fields("IDCAT").Value
                l_OP_DATE = MyRS.Fields("OP_DATE").Value
                ' A NULL issuing bank becomes an empty string, both for loading the category
                ' condition and for the calendar lookup.
                If Not Convert.IsDBNull(MyRS.Fields("BANKEMET").Value) Then
                    l_BANK = CStr(MyRS.Fields("BANKEMET").Value).Trim
                Else
                    l_BANK = ""
                End If
                If Not Convert.IsDBNull(MyRS.Fields("BANK_CAL_NAME").Value) Then
                    l_BANK_CAL = CStr(MyRS.Fields("BANK_CAL_NAME").Value).Trim
                Else
                    l_BANK_CAL = ""
                End If


                LoadCalendrier(pConnection, l_BANK_CAL, BankCal)

                ' Conditions are looked up by entity, category and bank. A VIR whose combination
                ' has none leaves m_bLoaded unset, which makes _DoCalculDateValeur return False.
                CatCondition.Load(pConnection, Entity_Name, l_IDCAT, l_BANK)

                If _DoCalculDateValeur(pConnection, l_OP_DATE, CatCondition, BankCal, GestDate) = True Then
                    ' Rows are written by id, so each VIR receives its own computed value date.
                    Sql = "update VIR " & _
                          "set VAL_DATE =" & l_OP_DATE.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", _
                                                                System.Globalization.DateTimeFormatInfo. _
                                                                    InvariantInfo) & _
                          " where IDTRSVIR=" & l_IDTRSVIR

                    MyCmd.CommandText = Sql
                    MyCmd.Execute()
                End If

                MyRS.MoveNext()
            Loop
            MyRS.Close()
            MyRS = Nothing

            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            Sql = Nothing

            Return True

        Catch ex As Exception
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If
            ' Errors here use code 26117.
            RaiseComException(" [ 26117 ] " & ex.Message)
        End Try

        Return False
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'CalculDateValeur
    '----------------
    'Calcul date valeur => val_date
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function ImpCalculDateValeur(ByRef p_VAL_DATE As Date, _
                                 ByRef p_IDCAT As Integer, _
                                 ByRef p_BANK As String) As Boolean
        ' Computes a value date without touching any row. p_VAL_DATE is the starting date on input
        ' and holds the computed date on output. Returns True only when _DoCalculDateValeur
        ' applied a condition.
        Dim MyConnection As ADODB.Connection = New ADODB.Connection
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim MyRS As ADODB.Recordset = Nothing
        Dim Sql As String
        Dim GestDate As GestionDate = New GestionDate
        Dim BankCal As Calendrier = New Calendrier
        Dim CatCondition As CategorieCondition = New CategorieCondition
        Dim l_BANK_CAL As String

        Try
            ' Preset so that an error or an unapplied condition leaves the result False.
            ImpCalculDateValeur = False
            l_BANK_CAL = ""

            MyConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            MyConnection.Open(Dsn_Fi)
            InitConnection(MyConnection)
            InitCommand(MyCmd, True)
            MyCmd.ActiveConnection = MyConnection

            GestDate.Load(MyConnection, Entity_Name)

            ' The condition is loaded before the calendar. _DoCalculDateValeur uses it only when
            ' its m_bLoaded flag is set.
            CatCondition.Load(MyConnection, Entity_Name, p_IDCAT, p_BANK)

            ' The bank's calendar name comes from ENTITE and stays empty when no non-null CAL
            ' exists. Quotes in the bank name are doubled.
            Sql = "select CAL from ENTITE where ENTITE.VPNAME='" & Replace(p_BANK, "'", "''") & "' and CAL is not null"
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()

            If MyRS.EOF = False Then
                l_BANK_CAL = CStr(MyRS.Fields("CAL").Value).Trim
            End If

            MyRS.Close()
            MyRS = Nothing

            ' Loaded through the instance cache, so repeated calls for the same bank reuse the
            ' calendar found earlier.
            LoadCalendrier(MyConnection, l_BANK_CAL, BankCal)
            If _DoCalculDateValeur(MyConnection, p_VAL_DATE, CatCondition, BankCal, GestDate) = True Then
                ImpCalculDateValeur = True
            End If

            MyConnection.Close()

            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

            Sql = Nothing

        Catch ex As Exception
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If
            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If
            RaiseComException(" [ 26110 ] " & ex.Message)
        End Try
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'CalculDateVal
    '-------------
    'Calcul date valeure => val_date
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function ImpCalculDateValeurVir(ByRef p_IDTRSVIR As Integer) As Boolean
        ' Recomputes one VIR's value date starting from the VAL_DATE already stored on it, not
        ' from OP_DATE, and writes the result back. Returns True only when the update ran. Errors
        ' use code 26110, which ImpCalculDateValeur also uses.
        Dim MyConnection As ADODB.Connection = New ADODB.Connection
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim MyRS As ADODB.Recordset = Nothing
        Dim Sql As String
        Dim GestDate As GestionDate = New GestionDate
        Dim BankCal As Calendrier = New Calendrier
        Dim CatCondition As CategorieCondition = New CategorieCondition
        Dim l_BANK_CAL As String
        Dim l_VAL_DATE As DateTime
        Dim l_IDCAT As Integer
        Dim l_BANK As String

        Try
            ImpCalculDateValeurVir = False
            l_BANK_CAL = ""
            l_BANK = ""

            MyConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            MyConnection.Open(Dsn_Fi)
            InitCommand(MyCmd, True)
            MyCmd.ActiveConnection = MyConnection


            ' Only the stored value date, category and bank are needed; calendar names are looked
            ' up separately below.
            Sql = "select VAL_DATE,IDCAT,BANKEMET from VIR where IDTRSVIR=" & p_IDTRSVIR
            MyCmd.CommandText = Sql

            MyRS = MyCmd.Execute()

            If MyRS.EOF = False Then
                ' VAL_DATE and IDCAT are assigned without a DBNull test, so both are expected to
                ' be set on the row.
                l_VAL_DATE = MyRS.Fields("VAL_DATE").Value
                l_IDCAT = MyRS.Fields("IDCAT").Value
                l_BANK = CStr(MyRS.Fields("BANKEMET").Value).Trim
            Else
                ' A missing row is reported with code 26111, which _UpdateVirOpDate also uses.
                RaiseComException(" [ 26111 ] No VIR with IDTRSVIR=" & p_IDTRSVIR)
            End If
            MyRS.Close()
            MyRS = Nothing

            GestDate.Load(MyConnection, Entity_Name)

            ' Loaded after the row read because it needs the row's category and bank.
            CatCondition.Load(MyConnection, Entity_Name, l_IDCAT, l_BANK)

            ' The same ENTITE lookup as ImpCalculDateValeur, using the bank read from the VIR.
            Sql = "select CAL from ENTITE where ENTITE.VPNAME='" & Replace(l_BANK, "'", "''") & "' and CAL is not null"
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()

            If MyRS.EOF = False Then
                l_BANK_CAL = CStr(MyRS.Fields("CAL").Value).Trim
            End If

            MyRS.Close()
            MyRS = Nothing

            LoadCalendrier(MyConnection, l_BANK_CAL, BankCal)

            ' The write happens only when a condition was applied. A VIR without a loaded category
            ' condition, or with value-date control off, keeps its stored value date.
            If _DoCalculDateValeur(MyConnection, l_VAL_DATE, CatCondition, BankCal, GestDate) = True Then
                ' The time part is forced to 00:00:00, so any time on the stored VAL_DATE is
                ' dropped on rewrite.
                Sql = "update VIR set VAL_DATE =" & l_VAL_DATE.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", _
                                                                        System.Globalization.DateTimeFormatInfo. _
                                                                            InvariantInfo) & " where IDTRSVIR=" & _
                      p_IDTRSVIR
                MyCmd.CommandText = Sql
                MyCmd.Execute()

                ' Set only after the update has executed, so True means the row was rewritten.
                ImpCalculDateValeurVir = True
            End If

            MyConnection.Close()

            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If

            Sql = Nothing

        Catch ex As Exception
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If
            If (Not MyConnection Is Nothing) Then
                MyConnection = Nothing
            End If
            RaiseComException(" [ 26110 ] " & ex.Message)
        End Try
    End Function


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'CalculDateExecutionEtValeurVirByWhere
    '------------------------------
    'Calcul date execution => op_date
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function _CalculDateExecutionEtValeurVirByWhere(ByRef pConnection As ADODB.Connection, ByRef p_SQLRequestWhere As String, ByVal p_bForceValue As Boolean) As Boolean
        ' Combines both calculations per VIR row. The execution date is recomputed first. The
        ' value date is then recomputed from the resulting OP_DATE when the execution date changed
        ' or when p_bForceValue asks for it. Because the value date is written even when
        ' _DoCalculDateValeur applies no condition, VAL_DATE is then set equal to OP_DATE.
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim MyRS As ADODB.Recordset = Nothing
        Dim Sql As String
        Dim GestDate As GestionDate = New GestionDate
        Dim CutOffTime As CutOffTimeRef = New CutOffTimeRef
        Dim CatCondition As CategorieCondition = New CategorieCondition
        Dim BankCal As Calendrier = New Calendrier

        Dim l_IDTRSVIR As Integer
        Dim l_IDCAT As Integer
        Dim l_OP_DATE As Date
        Dim l_OLD_OP_DATE As Date
        Dim l_VAL_DATE As Date
        Dim l_VIR_TYPE As Integer
        Dim l_BANK As String
        Dim l_DEVISE As String
        Dim l_BANK_CAL As String
        Dim l_DEVISE_CAL As String
        Dim l_bForceValue As Boolean

        Try


            InitCommand(MyCmd, True)
            MyCmd.ActiveConnection = pConnection

            ' One settings load serves both calculations for all rows.
            GestDate.Load(pConnection, Entity_Name)

            Sql = "select VIR.IDTRSVIR,VIR.IDCAT,VIR.VIR_TYPE,VIR.OP_DATE,VIR.BANKEMET,VIR.CURRENCY_AMOUNT," & _
                  "BANK_CAL.NOM_CALENDRIER as BANK_CAL_NAME," & _
                  "DEV_CAL.NOM_CALENDRIER as DEV_CAL_NAME " & _
                  "from VIR " & _
                  "left outer join ENTITE on {fn rtrim(ENTITE.VPNAME)}={fn rtrim(VIR.BANKEMET)} " & _
                  "left outer join CAL BANK_CAL on {fn rtrim(BANK_CAL.NOM_CALENDRIER)}={fn rtrim(ENTITE.CAL)} " & _
                  "left outer join DEVISE on {fn rtrim(DEVISE.DEVISE)}={fn rtrim(VIR.CURRENCY_AMOUNT)} " & _
                  "left outer join CAL DEV_CAL on {fn rtrim(DEV_CAL.NOM_CALENDRIER)}={fn rtrim(DEVISE.CAL)} " & _
                  " where " & p_SQLRequestWhere
            MyCmd.CommandText = Sql
            MyRS = MyCmd.Execute()

            Do While MyRS.EOF = False
                l_IDTRSVIR = MyRS.Fields("IDTRSVIR").Value
                l_IDCAT = MyRS.Fields("IDCAT").Value
                l_OP_DATE = MyRS.Fields("OP_DATE").Value
                ' Kept before the cut-off calculation overwrites l_OP_DATE; it is passed to the
                ' status insert.
                l_OLD_OP_DATE = l_OP_DATE

                ' The starting value date is the unchanged OP_DATE, used when only p_bForceValue
                ' triggers the recalculation.
                l_VAL_DATE = l_OP_DATE
                ' Reset from the parameter on each row, because a changed execution date sets it
                ' to True for that row only.
                l_bForceValue = p_bForceValue
                l_VIR_TYPE = MyRS.Fields("VIR_TYPE").Value
                ' Bank, currency and calendar names are assigned as read, without Trim, unlike the
                ' other methods. Padded values reach LoadCalendrier, CatCondition.Load and
                ' CheckBankHour as stored.
                l_BANK = MyRS.Fields("BANKEMET").Value
                l_DEVISE = MyRS.Fields("CURRENCY_AMOUNT").Value
                If Not Convert.IsDBNull(MyRS.Fields("BANK_CAL_NAME").Value) Then
                    l_BANK_CAL = MyRS.Fields("BANK_CAL_NAME").Value
                Else
                    l_BANK_CAL = ""
                End If
                If Not Convert.IsDBNull(MyRS.Fields("DEV_CAL_NAME").Value) Then
                    l_DEVISE_CAL = MyRS.Fields("DEV_CAL_NAME").Value
                Else
                    l_DEVISE_CAL = ""
                End If

                ' Reloaded for each row from its own id before the calculation.
                CutOffTime.LoadByVIR(pConnection, l_IDTRSVIR)

                If _
                    _DoCalculCutOffTime(pConnection, l_VIR_TYPE, l_OP_DATE, l_BANK, l_BANK_CAL, l_DEVISE, l_DEVISE_CAL, _
                                        GestDate, CutOffTime) = True Then

                    ' The update and the status entry run before the value date is computed, so
                    ' OP_DATE in the database already holds the new date.
                    _UpdateVirOpDate(pConnection, l_IDTRSVIR, l_OP_DATE)
                    _InsertStatusVirOpDateChange(pConnection, l_IDTRSVIR, l_OP_DATE, l_OLD_OP_DATE)

                    ' A moved execution date always forces a new value date, computed from the new
                    ' OP_DATE.
                    l_VAL_DATE = l_OP_DATE
                    l_bForceValue = True
                End If

                If l_bForceValue = True Then

                    ' The calendar and condition are loaded only for rows that recompute a value
                    ' date.
                    LoadCalendrier(pConnection, l_BANK_CAL, BankCal)

                    CatCondition.Load(pConnection, Entity_Name, l_IDCAT, l_BANK)

                    ' Its result is ignored: when no condition applies, l_VAL_DATE stays equal to
                    ' OP_DATE and is still written. For example, value-date control off with
                    ' p_bForceValue True gives VAL_DATE equal to OP_DATE for every selected row.
                    _DoCalculDateValeur(pConnection, l_VAL_DATE, CatCondition, BankCal, GestDate)

                    Sql = "update VIR " & _
                          "set VAL_DATE =" & l_VAL_DATE.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", _
                                                                 System.Globalization.DateTimeFormatInfo. _
                                                                     InvariantInfo) & _
                          " where IDTRSVIR=" & l_IDTRSVIR

                    MyCmd.CommandText = Sql
                    MyCmd.Execute()
                End If

                MyRS.MoveNext()
            Loop
            MyRS.Close()
            MyRS = Nothing

            ' release object memory
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            Sql = Nothing

            ' True means the loop finished. It does not indicate how many rows changed.
            Return True

        Catch ex As Exception
            If (Not MyRS Is Nothing) Then
                MyRS = Nothing
            End If
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If

            RaiseComException(" [ 26104 ] " & ex.Message)
        End Try

        Return False
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'UpdateVirOpDate
    'Update VIR set OP_DATE
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Function _UpdateVirOpDate(ByRef pConnection As ADODB.Connection, _
                              ByRef p_IDTRSVIR As Integer, _
                              ByRef p_OP_DATE As Date) As Boolean

        ' Writes one VIR's OP_DATE by id. The format string yields an ODBC timestamp escape: \t
        ' and \s emit literal t and s, and \' emits a quote. The text sent is therefore {ts
        ' 'yyyy-MM-dd 00:00:00'} with the time always midnight. InvariantInfo keeps digits and
        ' separators independent of the thread culture.
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim Sql As String
        Try

            MyCmd.ActiveConnection = pConnection
            ' comme le VIR_TMP est toujours créé
            ' par une alimentation
            ' on update toujours la date d'opération
            Sql = "UPDATE VIR SET OP_DATE=" & p_OP_DATE.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", _
                                                                 System.Globalization.DateTimeFormatInfo. _
                                                                     InvariantInfo) & " where IDTRSVIR=" & p_IDTRSVIR
            MyCmd.CommandText = Sql
            MyCmd.Execute()

            ' Returns True once the statement has executed. The number of affected rows is not
            ' checked, so an unknown id also returns True.
            Return True
        Catch ex As Exception
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If
            ' Errors here use code 26111.
            RaiseComException(" [ 26111 ] " & ex.Message)
        End Try

        Return False
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'UpdateVirTmpOpDate
    'Update VIR TMP set OP_DATE
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function _UpdateVirTmpOpDate(ByRef pConnection As ADODB.Connection, _
                                 ByRef p_IDTRSVIR As Integer, _
                                 ByRef p_OP_DATE As Date) As Boolean

        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim Sql As String
        Try

            MyCmd.ActiveConnection = pConnection
            Sql = "UPDATE VIR_TMP SET OP_DATE=" & p_OP_DATE.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", _
                                                                     System.Globalization.DateTimeFormatInfo. _
                                                                         InvariantInfo) & " where IDTRSVIR=" & p_IDTRSVIR
            MyCmd.CommandText = Sql
            MyCmd.Execute()

            Return True
        Catch ex As Exception
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If
            RaiseComException(" [ 26112 ] " & ex.Message)
        End Try

        Return False
    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'InsertStatusVirOpDateChange
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function _InsertStatusVirOpDateChange(ByRef pConnection As ADODB.Connection, _
                                          ByRef p_IDTRSVIR As Integer, _
                                          ByRef p_OP_DATE As Date, _
                                          ByRef p_OP_DATE_OLD As Date) As Boolean

        ' Appends a STATUS_VIR history entry for a VIR whose OP_DATE was just changed. It records
        ' the new date, the server's current time through the ODBC {fn now()} escape, and the
        ' current user's short and full names with quotes doubled. STATUS and IDCAUSE are fixed at
        ' 1 for every entry written here. Each caller in this class invokes it right after
        ' _UpdateVirOpDate.
        Dim MyCmd As ADODB.Command = New ADODB.Command
        Dim Sql As String
        Try
            MyCmd.ActiveConnection = pConnection

            Sql = "insert into STATUS_VIR (IDTRSVIR,STATUS_DATE,STATUS,STATUS_VUNAME,STATUS_FULLVUNAME,OP_DATE,IDCAUSE) " & _
                  "values (" & p_IDTRSVIR & ",{fn now()},1,'" & Replace(User_Name, "'", "''") & "','" & Replace(FullUser_Name, "'", "''") & "'," & _
                  p_OP_DATE.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", System.Globalization.DateTimeFormatInfo. _
                                         InvariantInfo) & ", 1)"
            MyCmd.CommandText = Sql
            MyCmd.Execute()

            ' Returns True once the insert has executed.
            Return True
        Catch ex As Exception
            If (Not MyCmd Is Nothing) Then
                MyCmd = Nothing
            End If
            ' Errors here use code 26113.
            RaiseComException(" [ 26113 ] " & ex.Message)
        End Try

        Return False
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'DoCalculCutOffTime
    '-------------------
    'Calcul CutOff Time
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function _DoCalculCutOffTime(ByRef pConnection As ADODB.Connection, _
                                 ByRef p_VIR_TYPE As Integer, _
                                 ByRef p_OP_DATE As Date, _
                                 ByRef p_BANK As String, _
                                 ByRef p_BANK_CAL As String, _
                                 ByRef p_DEVISE As String, _
                                 ByRef p_DEVISE_CAL As String, _
                                 ByRef p_GestionDate As GestionDate, _
                                 ByRef p_CutOffTime As CutOffTimeRef) As Boolean

        ' Fresh calendar objects on every call. LoadCalendrier fills them through the
        ' m_MyCalendriers cache.
        Dim BankCal As Calendrier = New Calendrier
        Dim DevCal As Calendrier = New Calendrier

        Try
            ' Zero steps, a forward step and calendar type 3 are passed to every CheckDate here.
            ' _DoCalculDateValeur instead takes these values from the category condition.
            Const l_iStep As Integer = 1
            Const l_iTypeCalendrier As Integer = 3
            Const l_iNbStep As Integer = 0
            ' Starts False, so a run in which no check asks for another pass reports no change and
            ' callers skip the write.
            _DoCalculCutOffTime = False

            ' Calendar checks and the bank cut-off check alternate in this loop. Each time
            ' CheckBankHour returns True the date goes through the calendars again, until cut-off
            ' control is off or CheckBankHour returns False. With both controls at 0 the result is
            ' False at once.
            Do
                ' ----------------------------
                ' controle date execution
                ' ----------------------------
                If p_GestionDate.m_iControleCalendriersVir > 0 Then
                    ' Both calendars are loaded on every pass of the outer loop, so repeated names
                    ' go through m_MyCalendriers first.
                    LoadCalendrier(pConnection, p_DEVISE_CAL, DevCal)
                    LoadCalendrier(pConnection, p_BANK_CAL, BankCal)
                    ' Repeats until one pass sees False from the currency calendar and then False
                    ' from the bank calendar; a True from the bank check sends the currency
                    ' calendar round again. Any repeating pass sets True. Trace: currency True;
                    ' then currency False, bank True; then both False gives True.
                    Do
                        If DevCal.CheckDate(p_OP_DATE, l_iNbStep, l_iStep, l_iTypeCalendrier) = False Then
                            If BankCal.CheckDate(p_OP_DATE, l_iNbStep, l_iStep, l_iTypeCalendrier) = False Then
                                Exit Do
                            End If
                            _DoCalculCutOffTime = True
                        End If
                        _DoCalculCutOffTime = True
                    Loop
                End If
                ' ----------------------------
                ' controle date hors cut off
                ' ----------------------------
                If p_GestionDate.m_iControleCutOffTimeVir > 0 AndAlso _
                   p_CutOffTime.CheckBankHour(pConnection, p_BANK, p_OP_DATE) = True Then
                    ' AndAlso keeps CheckBankHour from being called when cut-off control is off. A
                    ' True answer marks a change and restarts the outer loop, so a date moved for
                    ' the cut-off is checked against the calendars again before the cut-off is
                    ' tested once more.
                    _DoCalculCutOffTime = True
                Else
                    ' This is the only exit from the outer loop, so every run ends with the
                    ' cut-off check disabled or returning False.
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            RaiseComException(" [ 26114 ] " & ex.Message)
        End Try
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'DoCalculDateValeur
    '-------------------
    'Calcul Date Valeur
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function _DoCalculDateValeur(ByRef pConnection As ADODB.Connection, _
                                 ByRef p_VAL_DATE As Date, ByRef p_CatCondition As CategorieCondition, _
                                 ByRef p_CalBank As Calendrier, ByRef p_GestionDate As GestionDate) As Boolean

        Try
            ' Passes p_VAL_DATE by reference to CheckDate on the bank calendar, with parameters
            ' taken from the category condition. Returns True once CheckDate has been called,
            ' whatever it returns. Returns False without calling it unless m_iControleValDateVir
            ' is exactly 1 and the condition is loaded.
            _DoCalculDateValeur = False
            ' Defaults are a forward step, calendar type 3 and zero steps. A condition type other
            ' than 0 or 1 keeps type 3.
            Dim l_iStep As Integer = 1
            Dim l_iTypeCalendrier As Integer = 3
            Dim l_iNbStep As Integer = 0

            If p_GestionDate.m_iControleValDateVir = 1 Then
                If p_CatCondition.m_bLoaded = True Then

                    ' Only the sign of m_iStepDir counts: any negative value gives step -1, while
                    ' zero or positive keeps 1.
                    If p_CatCondition.m_iStepDir < 0 Then
                        l_iStep = -1
                    End If

                    If p_CatCondition.m_iType = 0 Then 'work days
                        l_iTypeCalendrier = 0
                    ElseIf p_CatCondition.m_iType = 1 Then 'working days for settlement
                        l_iTypeCalendrier = 3
                    End If

                    ' Worked case: m_iStepDir -2, m_iType 0 and m_iNbDays 2 lead to
                    ' CheckDate(date, 2, -1, 0).
                    l_iNbStep = p_CatCondition.m_iNbDays

                    p_CalBank.CheckDate(p_VAL_DATE, l_iNbStep, l_iStep, l_iTypeCalendrier)
                    ' Set regardless of CheckDate's answer, so callers write the date whenever a
                    ' loaded condition was used.
                    _DoCalculDateValeur = True
                End If
            End If

        Catch ex As Exception
            ' Errors here use code 26115.
            RaiseComException(" [ 26115 ] " & ex.Message)
        End Try
    End Function


End Class
