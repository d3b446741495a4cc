' Creates, updates and reads export models stored in PATTERNEXP, with their selected fields stored
' in PATTERNEXPELMNT, and every query is scoped to the current Entity_Name. ImplCreateModel and
' ImplUpdateModel each open their own connection and transaction and write the model rows. They
' then call UpdateDefaultModelFlag on the same command, so the default-flag changes join that
' transaction, and insert one PATTERNEXPELMNT row per colon-separated field id, whose FIELDNAME is
' looked up in a hashtable first handed to m_InitField. m_GetFilterConstraint and m_GetExpField
' run on a caller-supplied command and append into caller-owned builders and a hashtable, turning
' a filter into extra WHERE clauses and a model into a select list plus an XML column description.
' Failures go to RaiseComException with a numeric prefix per method.
Imports ADODB
Imports System.Text

Partial Public Class ImplEXP
    Inherits BASE

    '===============================================================================
    'Name : UpdateDefaultModelFlag
    '===============================================================================
    Private Sub UpdateDefaultModelFlag(ByRef p_oCmd As Command, p_strPID As String, p_strTransType As String, p_strDefaultModel As String)
        ' Sets the DEFAULTPATTERN flag around model p_strPID according to p_strDefaultModel, which
        ' is compared case-sensitively against three exact values. YESBYUSER clears the flag for
        ' this entity, transaction type and user, then sets it on p_strPID. NOBYUSER only clears
        ' it on p_strPID for this entity and user. YES clears it for this entity and transaction
        ' type across all users, then sets it on p_strPID. Any other value, Nothing included,
        ' clears it on p_strPID for the entity. It uses the caller's command, so the updates run
        ' inside the caller's transaction.
        Dim l_strQry As StringBuilder = New StringBuilder("", 512)

        Try
            ' Clearing first and setting second leaves p_strPID as the only flagged model of this
            ' entity, transaction type and user, provided it matches them; swapping the two
            ' statements would clear the flag just set. CLng fails on an empty or non-numeric
            ' type, which sends control to the Catch.
            If String.Compare(p_strDefaultModel, "YESBYUSER") = 0 Then
                l_strQry.Append("UPDATE PATTERNEXP SET DEFAULTPATTERN = 0 WHERE VPNAME = '")
                l_strQry.Append(Replace(Entity_Name, "'", "''"))
                l_strQry.Append("' AND TYPETRANS = ")
                l_strQry.Append(CLng(p_strTransType))
                l_strQry.Append(" AND VUNAME = '")
                l_strQry.Append(Replace(User_Name, "'", "''"))
                l_strQry.Append("'")
                p_oCmd.CommandText = l_strQry.ToString
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                ' Emptying the builder keeps the first statement's text out of the second.
                l_strQry.Remove(0, l_strQry.Length)
                l_strQry.Append("UPDATE PATTERNEXP SET DEFAULTPATTERN = 1 WHERE PID = ")
                l_strQry.Append(CLng(p_strPID))
                l_strQry.Append(" AND VPNAME = '")
                l_strQry.Append(Replace(Entity_Name, "'", "''"))
                l_strQry.Append("'")
                l_strQry.Append(" AND VUNAME = '")
                l_strQry.Append(Replace(User_Name, "'", "''"))
                l_strQry.Append("'")
                p_oCmd.CommandText = l_strQry.ToString
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                ' Exit Try skips the remaining cases but still runs Finally.
                Exit Try
            End If

            ' No model becomes the default on this path; only this user's copy of p_strPID loses
            ' the flag.
            If String.Compare(p_strDefaultModel, "NOBYUSER") = 0 Then
                l_strQry.Append("UPDATE PATTERNEXP SET DEFAULTPATTERN = 0 where PID = ")
                l_strQry.Append(CLng(p_strPID))
                l_strQry.Append(" AND VPNAME = '")
                l_strQry.Append(Replace(Entity_Name, "'", "''"))
                l_strQry.Append("'")
                l_strQry.Append(" AND VUNAME = '")
                l_strQry.Append(Replace(User_Name, "'", "''"))
                l_strQry.Append("'")
                p_oCmd.CommandText = l_strQry.ToString
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                Exit Try
            End If

            ' Unlike YESBYUSER, no VUNAME condition applies, so the clear and the set reach models
            ' of every user of the entity.
            If String.Compare(p_strDefaultModel, "YES") = 0 Then
                l_strQry.Append("UPDATE PATTERNEXP SET DEFAULTPATTERN = 0 WHERE VPNAME = '")
                l_strQry.Append(Replace(Entity_Name, "'", "''"))
                l_strQry.Append("' AND TYPETRANS = ")
                l_strQry.Append(CLng(p_strTransType))
                p_oCmd.CommandText = l_strQry.ToString
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                l_strQry.Remove(0, l_strQry.Length)
                l_strQry.Append("UPDATE PATTERNEXP SET DEFAULTPATTERN = 1 WHERE PID = ")
                l_strQry.Append(CLng(p_strPID))
                l_strQry.Append(" AND VPNAME = '")
                l_strQry.Append(Replace(Entity_Name, "'", "''"))
                l_strQry.Append("'")
                p_oCmd.CommandText = l_strQry.ToString
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                Exit Try
            End If

            ' Fallback for any unrecognised value: clears the flag on this model for the entity
            ' only.
            l_strQry.Append("UPDATE PATTERNEXP SET DEFAULTPATTERN = 0 where PID = ")
            l_strQry.Append(CLng(p_strPID))
            l_strQry.Append(" AND VPNAME = '")
            l_strQry.Append(Replace(Entity_Name, "'", "''"))
            l_strQry.Append("'")
            p_oCmd.CommandText = l_strQry.ToString
            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
        Catch objException As Exception
            ' The first failure reported while WriteStackTrace is False carries the stack trace in
            ' an HTML comment after the message; later ones carry only the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9013]" + objException.Message + "<!--" + objException.StackTrace + "-->")
            Else
                RaiseComException("[9013]" + objException.Message)
            End If
        Finally
            l_strQry = Nothing
        End Try

    End Sub

    Public Function ImplCreateModel(ByVal p_strModelName As String, ByVal p_strDataType As String, _
                                ByVal p_strTransType As String, ByVal p_strListSelected As String, _
                                ByVal p_strDefaultModel As String) As Integer
        ' Returns 1 without opening the connection when the name, data type, transaction type or
        ' field list is null or empty. Returns 2 when the new model cannot be counted exactly
        ' once, and 0 after committing. p_strDefaultModel may be empty because it is only passed
        ' on to UpdateDefaultModelFlag.
        Dim l_strQry As StringBuilder = New StringBuilder("", 512)
        Dim l_objRs As Recordset = Nothing
        Dim l_objCnx As Connection = New Connection
        Dim l_objCmd As Command = New Command
        Dim l_strDate As DateTime = New DateTime
        Dim l_strDateBase As String
        Dim l_strPattern As String
        Dim l_strRandom As String = Nothing
        Dim l_objRdom As New Random()
        Dim l_objHashTable As Hashtable = New Hashtable(200)
        Dim i As Integer
        Dim myNewArray() As String
        Dim l_intTransaction As Integer = 0
        Dim l_intReturn As Integer = 0

        Try
            If Not String.IsNullOrEmpty(p_strModelName) AndAlso Not String.IsNullOrEmpty(p_strDataType) AndAlso Not String.IsNullOrEmpty(p_strTransType) AndAlso Not String.IsNullOrEmpty(p_strListSelected) Then
                'Initilization connection and command
                InitCommand(l_objCmd, True)
                ' Recordsets opened through this connection use client-side cursors.
                l_objCnx.CursorLocation = CursorLocationEnum.adUseClient
                l_objCnx.Open(Dsn_Fi)
                InitConnection(l_objCnx)
                ' The nesting level returned here is kept so the error path can hand it to
                ' FreeDbContext; it stays 0 when a failure happens earlier.
                l_intTransaction = l_objCnx.BeginTrans()
                l_objCmd.ActiveConnection = l_objCnx

                'Insert into PATTERNEXP
                l_strDate = DateTime.Now
                ' The escaped format yields an ODBC timestamp literal of the form {ts 'yyyy-MM-dd
                ' HH:mm:ss'} filled with the current time to the second; the same string is reused
                ' in the PID lookup, so both match exactly.
                l_strDateBase = l_strDate.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}")
                ' Masking the hash with Integer.MaxValue gives a non-negative bound for Next, so
                ' RANDOM is a non-negative number below it, or 0 when the bound is 0. Together
                ' with the timestamp and entity, it is how the new row is found again, since the
                ' insert does not return its PID.
                l_strRandom = (l_objRdom.Next(l_objRdom.GetHashCode() And Integer.MaxValue)).ToString
                ' The label is trimmed and written as a Unicode literal; CLng fails on non-numeric
                ' type codes before anything executes.
                l_strQry.Append("insert into PATTERNEXP (VUNAME,LABEL,TYPETRANS,TYPEDATA,VPNAME,DATE_TIME_CREAT,RANDOM) " & _
                               "VALUES ('" & Replace(User_Name, "'", "''") & "',N'" & p_strModelName.Replace("'", "''").Trim & "'," & CLng(p_strTransType) & _
                               "," & CLng(p_strDataType) & _
                               ",'" & Replace(Entity_Name, "'", "''") & "'," & _
                               l_strDateBase & "," & l_strRandom & ")")
                l_objCmd.CommandText = l_strQry.ToString
                l_objCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                l_strQry.Remove(0, l_strQry.Length)

                'verify if rows inserted exists
                l_strQry.Append("SELECT COUNT(*) AS NUM FROM PATTERNEXP WHERE {fn rtrim(LABEL)} = N'" & p_strModelName.Replace("'", "''").Trim & "'")
                ' Counts models of this entity and data type whose right-trimmed label equals the
                ' trimmed new name, the row just inserted included.
                l_strQry.Append(" AND TYPEDATA = " & CLng(p_strDataType))
                l_strQry.Append(" AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'")
                l_objCmd.CommandText = l_strQry.ToString
                l_objRs = l_objCmd.Execute(, , CommandTypeEnum.adCmdText Or ExecuteOptionEnum.adExecuteUnknown)
                l_strQry.Remove(0, l_strQry.Length)
                ' A count other than 1, for example 2 when an earlier model of this entity and
                ' data type has the same trimmed label, frees the context with the open
                ' transaction level. The function then yields 2 through its own name, because Exit
                ' Try skips the Return below.
                If CInt(l_objRs.Fields("NUM").Value) <> 1 Then
                    FreeDbContext(l_objRs, l_objCmd, l_objCnx, l_intTransaction)
                    ImplCreateModel = 2
                    Exit Try
                End If
                'ini l_obj (close, delete memory)
                l_objRs.Close()
                l_objRs = Nothing

                ' Finds the PID by entity, the exact timestamp literal and the random number
                ' written by the insert; with no match, l_strPattern stays empty.
                l_strQry.Append("select PID AS ID from PATTERNEXP WHERE VPNAME = '" & Replace(Entity_Name, "'", "''") & "' AND DATE_TIME_CREAT = " & l_strDateBase & " AND RANDOM = " & l_strRandom)
                l_objCmd.CommandText = l_strQry.ToString
                l_objRs = l_objCmd.Execute(, , CommandTypeEnum.adCmdText Or ExecuteOptionEnum.adExecuteUnknown)
                l_strQry.Remove(0, l_strQry.Length)
                If Not l_objRs.EOF Then
                    l_strPattern = l_objRs.Fields("ID").Value.ToString
                Else
                    l_strPattern = ""
                End If
                'ini l_obj (close, delete memory)
                l_objRs.Close()
                l_objRs = Nothing

                ' An empty PID skips the default-flag update.
                If Not String.IsNullOrEmpty(l_strPattern) Then
                    UpdateDefaultModelFlag(l_objCmd, l_strPattern, p_strTransType, p_strDefaultModel)
                End If

                'Insert into patternexpelmnt
                m_InitField(l_objHashTable, p_strTransType)
                ' The field list is colon-separated numeric ids, so "3:7:12" inserts three rows.
                ' Each id must parse with CLng and have an entry in the hashtable, or ToString on
                ' the missing Nothing entry fails and control goes to the Catch.
                myNewArray = p_strListSelected.Split(":"c)

                For i = 0 To myNewArray.GetLength(0) - 1
                    l_strQry.Append("insert into PATTERNEXPELMNT (PID,XMLID,FIELDNAME) values (")
                    l_strQry.Append(l_strPattern)
                    l_strQry.Append(",")
                    l_strQry.Append(CLng(myNewArray(i)))
                    l_strQry.Append(",'")

                    l_strQry.Append(l_objHashTable.Item(myNewArray(i)).ToString.Replace("'", "''"))

                    l_strQry.Append("')")
                    l_objCmd.CommandText = l_strQry.ToString
                    l_objCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                    l_strQry.Remove(0, l_strQry.Length)
                Next

                ' Commit comes only after the model row, the flags and every element are written,
                ' so a failure at any step never reaches it.
                l_objCnx.CommitTrans()

                'set the objects to nothing
                l_objCmd = Nothing
                l_objCnx.Close()
                l_objCnx = Nothing
            Else
                ' 1 reports missing required input; the connection was created but never opened.
                l_intReturn = 1
            End If

            Return l_intReturn
        Catch objException As Exception
            ' The transaction level is 0 here if the failure came before BeginTrans.
            FreeDbContext(l_objRs, l_objCmd, l_objCnx, l_intTransaction)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9011]" + objException.Message + "<!--" + objException.StackTrace + "-->")
            Else
                RaiseComException("[9011]" + objException.Message)
            End If
        Finally
            l_strQry = Nothing
            l_objRdom = Nothing
            l_strDate = Nothing
            l_objHashTable = Nothing
        End Try
    End Function

    Public Sub ImplUpdateModel(ByVal p_strId As String, ByVal p_strListSelected As String, ByVal p_strDefaultModel As String)
        ' Replaces the field list of model p_strId in one transaction: it deletes the old
        ' elements, reads the model's TYPETRANS, updates the default flag, then inserts one
        ' element per colon-separated id. The delete and the type lookup are restricted to a PID
        ' owned by Entity_Name, while the inserts use p_strId as given.
        Dim l_strQry As StringBuilder = New StringBuilder("", 512)
        Dim l_objRs As Recordset = Nothing
        Dim l_objCnx As Connection = New Connection
        Dim l_objCmd As Command = New Command
        Dim l_objHashTable As Hashtable = New Hashtable(200)
        Dim i As Integer
        Dim myNewArray() As String
        Dim l_strTypeTrans As String
        Dim l_intTransaction As Integer = 0

        Try
            l_strTypeTrans = ""

            'Initilization connection and command
            InitCommand(l_objCmd, True)
            l_objCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_objCnx.Open(Dsn_Fi)
            InitConnection(l_objCnx)
            l_intTransaction = l_objCnx.BeginTrans()
            l_objCmd.ActiveConnection = l_objCnx

            ' Deleting first lets the same ids be resubmitted without duplicate rows; the subquery
            ' limits the delete to a model of this entity.
            l_strQry.Append("DELETE FROM PATTERNEXPELMNT WHERE PID in (SELECT PID FROM PATTERNEXP WHERE PID = " & CLng(p_strId) & " AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "')")
            l_objCmd.CommandText = l_strQry.ToString
            l_objCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
            l_strQry.Remove(0, l_strQry.Length)

            l_strQry.Append("SELECT TYPETRANS FROM PATTERNEXP WHERE PID = " & CLng(p_strId) & " AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'")
            l_objCmd.CommandText = l_strQry.ToString
            l_objRs = l_objCmd.Execute()
            l_strQry.Remove(0, l_strQry.Length)
            ' If the model is not found for this entity, l_strTypeTrans stays empty. That value
            ' still goes to UpdateDefaultModelFlag and m_InitField, and CLng on it fails in the
            ' YES and YESBYUSER cases.
            If Not l_objRs.EOF Then
                l_strTypeTrans = l_objRs.Fields("TYPETRANS").Value.ToString
            End If
            'ini l_obj (close, delete memory)
            l_objRs.Close()
            l_objRs = Nothing

            ' The shared command keeps the flag updates inside this transaction.
            UpdateDefaultModelFlag(l_objCmd, p_strId, l_strTypeTrans, p_strDefaultModel)

            'Update table patternexpelmnt
            m_InitField(l_objHashTable, l_strTypeTrans)
            ' Same colon-separated id format as in ImplCreateModel; every id needs a hashtable
            ' entry.
            myNewArray = p_strListSelected.Split(":"c)

            For i = 0 To myNewArray.GetLength(0) - 1
                l_strQry.Append("insert into PATTERNEXPELMNT (PID,XMLID,FIELDNAME) values (" & CLng(p_strId) & "," & CLng(myNewArray(i)) & ",'")
                l_strQry.Append(l_objHashTable.Item(myNewArray(i)).ToString.Replace("'", "''") & "')")
                l_objCmd.CommandText = l_strQry.ToString
                l_objCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                l_strQry.Remove(0, l_strQry.Length)
            Next

            ' Reached only when the delete, flag update and every insert succeeded.
            l_objCnx.CommitTrans()

            'set the objects to nothing
            l_objCmd = Nothing
            l_objCnx.Close()
            l_objCnx = Nothing
        Catch objException As Exception
            FreeDbContext(l_objRs, l_objCmd, l_objCnx, l_intTransaction)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9012]" + objException.Message + "<!--" + objException.StackTrace + "-->")
            Else
                RaiseComException("[9012]" + objException.Message)
            End If
        Finally
            l_strQry = Nothing
            l_objHashTable = Nothing
        End Try
    End Sub

    ' if a filter exists, give its constraints
    Private Sub m_GetFilterConstraint(ByVal p_strFilterId As String, ByRef p_strConstraint As StringBuilder, ByRef p_oCmd As Command)
        ' Appends one " AND <SELECTION>" clause to p_strConstraint for each element of filter
        ' p_strFilterId of type 1, 2, 3, 20, 500 or 501 for this entity. When the builder is
        ' non-empty afterwards, the whole builder, including anything the caller already put
        ' there, is wrapped in an IN subquery on VIR.IDTRSVIR. With an empty filter id no query
        ' runs, and l_intDataBase stays 0, so an existing constraint is left unwrapped.
        Dim l_strQry As System.Text.StringBuilder = New System.Text.StringBuilder("", 512)
        Dim l_strFilter As System.Text.StringBuilder = New System.Text.StringBuilder("", 512)
        Dim l_objRs As Recordset = Nothing
        Dim l_intDataBase As Integer

        Try
            'recup n° type du filter
            If Not String.IsNullOrEmpty(p_strFilterId) Then
                l_strQry.Append("SELECT SELECTION,NATURE,TYPE FROM FILTERPAY,ELEMENTPAY WHERE FILTERPAY.IDFILTER = ELEMENTPAY.IDFILTER AND ELEMENTPAY.IDFILTER = ")
                l_strQry.Append(CLng(p_strFilterId))
                l_strQry.Append(" AND TYPE IN (1,2,3,20,500,501) AND VPNAME = '")
                l_strQry.Append(Replace(Entity_Name, "'", "''"))
                l_strQry.Append("'")
                p_oCmd.CommandText = l_strQry.ToString
                l_objRs = p_oCmd.Execute()
                While Not l_objRs.EOF
                    ' Overwritten on every row, so only the last row's TYPE decides the wrapping
                    ' below.
                    l_intDataBase = CInt(l_objRs.Fields("TYPE").Value)
                    'ne pas prendre en compte le filter esme (nature = 41 et selection = "VIR_TYPE in (0)")
                    If Not ((CInt(l_objRs.Fields("NATURE").Value) = 41) And (String.Compare(l_objRs.Fields("SELECTION").Value.ToString, "VIR_TYPE in (0)") = 0)) Then
                        l_strFilter.Append(l_objRs.Fields("SELECTION").Value.ToString)
                        ' NATURE 41 to 49, 410 to 416 or 451 gets a "VIR." prefix so the column
                        ' resolves against VIR. For example, SELECTION "AMOUNT > 100" with NATURE
                        ' 42 becomes "VIR.AMOUNT > 100".
                        If ((CInt(l_objRs.Fields("NATURE").Value) >= 41) AndAlso (CInt(l_objRs.Fields("NATURE").Value) <= 49)) OrElse ((CInt(l_objRs.Fields("NATURE").Value) >= 410) AndAlso (CInt(l_objRs.Fields("NATURE").Value) <= 416) OrElse (CInt(l_objRs.Fields("NATURE").Value) = 451)) Then
                            l_strFilter.Insert(0, "VIR.")
                        End If
                        ' NATURE 31 turns the selection into the tail of a WHERE over the
                        ' beneficiary group tables, closed by the appended parenthesis; it can't
                        ' also get the VIR. prefix because 31 lies outside those ranges.
                        If (CInt(l_objRs.Fields("NATURE").Value) = 31) Then
                            l_strFilter.Insert(0, " BENEF.BENEF_NAME in (SELECT GRP_BENEF_LIST.BENEF_NAME FROM GRP_BENEF_LIST,GRP_BENEF WHERE GRP_BENEF_LIST.IDGRP = GRP_BENEF.IDGRP AND ")
                            l_strFilter.Append(" )")
                        End If

                        ' Each kept selection is joined with AND, and l_strFilter is emptied so
                        ' the next row starts fresh.
                        p_strConstraint.Append(" AND ")
                        p_strConstraint.Append(l_strFilter.ToString)
                        l_strFilter.Remove(0, l_strFilter.Length)
                    End If
                    l_objRs.MoveNext()
                End While
                'ini l_obj (close, delete memory)
                l_objRs.Close()
                l_objRs = Nothing
            End If

            If p_strConstraint.Length > 0 Then
                ' TYPE 2 selects from the table named by m_strVirTab under the alias VIR, TYPE 3
                ' joins VIR with REMISE, and any other last TYPE leaves the AND clauses unwrapped.
                ' The prepended text ends inside the subquery's WHERE, so the existing AND clauses
                ' continue it.
                If l_intDataBase = 2 Then
                    p_strConstraint.Insert(0, " AND VIR.IDTRSVIR IN ( SELECT VIR.IDTRSVIR FROM " & m_strVirTab & " VIR WHERE VIR.VPNAME = '" & Replace(Entity_Name, "'", "''") & "' ")
                    p_strConstraint.Append(")")
                ElseIf l_intDataBase = 3 Then
                    p_strConstraint.Insert(0, " AND VIR.IDTRSVIR IN ( SELECT VIR.IDTRSVIR FROM VIR,REMISE WHERE VIR.IDREMISE = REMISE.IDREMISE AND VIR.VPNAME = '" & Replace(Entity_Name, "'", "''") & "' ")
                    p_strConstraint.Append(")")
                End If
            End If

            'set objects to nothing
            l_strQry = Nothing
            l_strFilter = Nothing
        Catch objException As Exception
            'set objects to nothing
            l_strQry = Nothing
            l_strFilter = Nothing

            ' Nothing is passed for command and connection, and 0 for the transaction level, so
            ' the caller's command is not handed to FreeDbContext.
            Dim l_objCmd As Command = Nothing
            Dim l_objCnx As Connection = Nothing

            FreeDbContext(l_objRs, l_objCmd, l_objCnx, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9002]" + objException.Message + "<!--" + objException.StackTrace + "-->")
            Else
                RaiseComException("[9002]" + objException.Message)
            End If
        End Try
    End Sub

    Private Sub m_GetExpField(ByVal p_strModelId As String, ByRef p_strField As StringBuilder, _
                               ByRef p_strXmlId As StringBuilder, ByRef p_HashXmlId As Hashtable, _
                               ByRef p_oCmd As Command, ByRef p_oValues As REQUESTDATA)
        ' For model p_strModelId, builds a comma-separated select list in p_strField, an XML
        ' column description in p_strXmlId, and a map in p_HashXmlId from column key to XMLID,
        ' updating m_intCol and m_blnHaveColFact along the way. With an empty model id, the rows
        ' come from a new Recordset shaped by m_FormatExpField from p_oValues instead of the
        ' database.
        Dim l_strQry As StringBuilder = New StringBuilder("", 2048)
        Dim l_objRs As Recordset = Nothing
        Dim i As Integer
        Dim myNewArray() As String
        Dim strKeyTable As String

        Try
            If (String.IsNullOrEmpty(p_strModelId)) Then
                l_objRs = New Recordset()
                'Format and return rs needed
                m_FormatExpField(l_objRs, p_oValues)
            Else
                l_strQry.Append("SELECT FIELDNAME,XMLID FROM PATTERNEXP,PATTERNEXPELMNT ")
                l_strQry.Append("WHERE PATTERNEXP.PID = PATTERNEXPELMNT.PID AND PATTERNEXP.PID = ")
                l_strQry.Append(CLng(p_strModelId))
                l_strQry.Append(" AND VPNAME = '")
                l_strQry.Append(Replace(Entity_Name, "'", "''"))
                l_strQry.Append("'")
                p_oCmd.CommandText = l_strQry.ToString
                l_objRs = p_oCmd.Execute()
            End If

            While Not l_objRs.EOF
                ' Rows with a blank FIELDNAME add nothing to the select list or XML but still
                ' reach the key mapping below.
                If Not String.IsNullOrEmpty(l_objRs.Fields("FIELDNAME").Value.ToString.Trim) Then
                    If p_strField.Length = 0 Then
                        p_strField.Append(l_objRs.Fields("FIELDNAME").Value.ToString)
                    Else
                        p_strField.Append(" , ")
                        p_strField.Append(l_objRs.Fields("FIELDNAME").Value.ToString)
                    End If

                    ' XMLIDs 110, 111 and 112 emit twelve numbered entries and add 12 to m_intCol;
                    ' XMLID 111 gives col id 1 holding 111 through col id 12 holding 111.
                    If CInt(l_objRs.Fields("XMLID").Value) = 110 OrElse CInt(l_objRs.Fields("XMLID").Value) = 111 OrElse CInt(l_objRs.Fields("XMLID").Value) = 112 Then
                        For i = 1 To 12
                            p_strXmlId.Append("<col id=""")
                            p_strXmlId.Append(i.ToString)
                            p_strXmlId.Append(""">")
                            p_strXmlId.Append(l_objRs.Fields("XMLID").Value.ToString)
                            p_strXmlId.Append("</col>")
                            m_intCol = m_intCol + 1
                        Next
                    ElseIf (CInt(l_objRs.Fields("XMLID").Value) >= 136 And CInt(l_objRs.Fields("XMLID").Value) <= 145) _
                        OrElse CInt(l_objRs.Fields("XMLID").Value) = 185 OrElse (CInt(l_objRs.Fields("XMLID").Value) >= 231 And CInt(l_objRs.Fields("XMLID").Value) <= 233) _
                        OrElse CInt(l_objRs.Fields("XMLID").Value) = 247 OrElse CInt(l_objRs.Fields("XMLID").Value) = 248 Then
                        'Champs factures
                        p_strXmlId.Append("<colfact>")
                        ' These entries are not counted in m_intCol; they only set
                        ' m_blnHaveColFact.
                        p_strXmlId.Append(l_objRs.Fields("XMLID").Value.ToString)
                        p_strXmlId.Append("</colfact>")
                        m_blnHaveColFact = True
                    Else
                        ' Every other XMLID adds one plain entry and one to m_intCol.
                        p_strXmlId.Append("<col>")
                        p_strXmlId.Append(l_objRs.Fields("XMLID").Value)
                        p_strXmlId.Append("</col>")
                        m_intCol = m_intCol + 1
                    End If
                End If

                ' For the twelve-column XMLIDs, FIELDNAME is a comma-separated list. A part
                ' containing " AS " is keyed by the word after its last space, otherwise by the
                ' text after its first dot, so "T.A1, T.A2 AS X" gives keys "A1" and "X". A part
                ' without a dot is kept whole, leading space included.
                If CInt(l_objRs.Fields("XMLID").Value) = 110 OrElse CInt(l_objRs.Fields("XMLID").Value) = 111 OrElse CInt(l_objRs.Fields("XMLID").Value) = 112 Then
                    myNewArray = l_objRs.Fields("FIELDNAME").Value.ToString.Split(","c)
                    For i = 0 To myNewArray.GetLength(0) - 1
                        If myNewArray(i).ToString.Contains(" AS ") Then
                            strKeyTable = myNewArray(i).Substring(myNewArray(i).LastIndexOf(" "c) + 1)
                        Else
                            strKeyTable = myNewArray(i).Substring(myNewArray(i).IndexOf("."c) + 1)
                        End If
                        ' The first XMLID seen for a key wins; later duplicates are ignored.
                        If Not p_HashXmlId.ContainsKey(strKeyTable) Then
                            p_HashXmlId.Add(strKeyTable, l_objRs.Fields("XMLID").Value.ToString)
                        End If
                    Next
                Else
                    ' A single field follows the same rule, but a name with no dot is trimmed and
                    ' an empty key is not added, so "T.COL" maps "COL".
                    If l_objRs.Fields("FIELDNAME").Value.ToString.Contains(" AS ") Then
                        strKeyTable = l_objRs.Fields("FIELDNAME").Value.ToString.Substring(l_objRs.Fields("FIELDNAME").Value.ToString.LastIndexOf(" "c) + 1)
                    Else
                        If l_objRs.Fields("FIELDNAME").Value.ToString.Contains(".") Then
                            strKeyTable = l_objRs.Fields("FIELDNAME").Value.ToString.Substring(l_objRs.Fields("FIELDNAME").Value.ToString.IndexOf("."c) + 1)
                        Else
                            strKeyTable = l_objRs.Fields("FIELDNAME").Value.ToString.Trim
                        End If
                    End If

                    If Not p_HashXmlId.ContainsKey(strKeyTable) AndAlso Not String.IsNullOrEmpty(strKeyTable) Then
                        p_HashXmlId.Add(strKeyTable, l_objRs.Fields("XMLID").Value.ToString)
                    End If
                End If
                l_objRs.MoveNext()
            End While
            'ini l_obj (close, delete memory)
            l_objRs.Close()
            l_objRs = Nothing
            'set objects to nothing
            l_strQry = Nothing
        Catch objException As Exception
            'set objects to nothing
            l_strQry = Nothing
            Dim l_objCmd As Command = Nothing
            Dim l_objCnx As Connection = Nothing

            FreeDbContext(l_objRs, l_objCmd, l_objCnx, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9010]" + objException.Message + "<!--" + objException.StackTrace + "-->")
            Else
                RaiseComException("[9010]" + objException.Message)
            End If
        End Try
    End Sub

End Class
