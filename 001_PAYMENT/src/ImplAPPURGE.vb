Option Strict Off
Option Explicit On
Imports System.Text
Imports System.Globalization
Imports ADODB

''' <summary>
''' Maintains the automatic purges of the current entity: AP rows with APTYPE 1, their links to
''' groups in AP_GRP or to categories in AP_CAT, one AP_TASK row per purge, the task settings in
''' AP_TASK_DATA, and its schedule in AP_TASK_CAL and AP_TASK_CAL_DATA. Each public Impl method
''' opens its own ADODB connection on Dsn_Fi and passes one command object down to the private
''' helpers. Every statement of one call therefore runs on that connection and, where a transaction
''' is begun, inside it. Read methods return XML text, and every statement that touches AP filters
''' on, or sets, VPNAME = Entity_Name.
''' </summary>
Public Class ImplAPPURGE
    Inherits BASE

    ''' <summary>
    ''' Win32 GetThreadLocale from kernel32 returns the locale identifier of the calling thread. The
    ''' methods below compare it with CLocaleId.CEnglish_United_States to choose month-first dates
    ''' over day-first ones. They use it both when writing dates into the XML and when reading
    ''' STARTDATE and ENDDATE back from a request.
    ''' </summary>
    Private Declare Auto Function GetThreadLocale Lib "kernel32.dll" () As Integer

    '******************************************************************************************
    '* Purpose: modify a auto purge
    '******************************************************************************************
    Public Function ImplModPurge(ByRef p_arrValues As REQUESTDATA) As Boolean
        ' Rewrites an existing purge from request values in one transaction: first the AP status,
        ' then its group or category links, then the task data and schedule through m_ModTask. The
        ' function value starts True and is set to False only after the commit, so False means the
        ' change was stored.
        Dim l_strSQL As StringBuilder = New StringBuilder("", 1024)
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = New ADODB.Command
        ' l_iTrans stays 0 until BeginTrans returns the nesting level, so the catch path can hand
        ' FreeDbContext either the open level or 0.
        Dim l_iTrans As Integer = 0
        Dim l_arrVal() As String
        Dim i As Integer

        Try
            ImplModPurge = True

            'VARIABLE D'INIT DES OBJETSS CRW & DB
            InitCommand(l_oCmd, True)
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)
            l_oCmd.ActiveConnection = l_oCnx
            ' Every statement after this one is part of the transaction, including those that
            ' m_ModTask and its helpers run through l_oCmd.
            l_iTrans = l_oCnx.BeginTrans()

            '-------------  UPDATE AP -----------------------------------
            l_strSQL.Append("UPDATE AP SET ")
            ' Status comes from the presence of APSTATUS, not from its value. Any item returned as
            ' non-Nothing, even "0", gives STATUS = 1, and an absent item gives 0.
            If p_arrValues.Item("APSTATUS") Is Nothing Then l_strSQL.Append("STATUS = 0") Else l_strSQL.Append("STATUS = 1")
            l_strSQL.Append(" WHERE IDAP =")
            ' CLng throws for text that is not numeric, so only a number reaches the statement. A
            ' fractional value is rounded to even: "7.5" gives 8 and "6.5" gives 6.
            l_strSQL.Append(CLng(p_arrValues.Item("IDAP").ToString()))
            l_strSQL.Append(" AND  VPNAME = '")
            l_strSQL.Append(Entity_Name)
            l_strSQL.Append("'")

            l_oCmd.CommandText = l_strSQL.ToString()
            ' The UPDATE runs before the existence check. A wrong IDAP therefore updates nothing,
            ' and the check below then sends the call to the catch path.
            l_oCmd.Execute()

            l_strSQL.Remove(0, l_strSQL.Length)

            ' Parameterized count of the AP row for this IDAP and entity. Zero rows raises
            ' ArgumentException, which sends control to the catch path before any link row is
            ' deleted. The DELETE statements below filter on IDAP alone, so this check is what
            ' ties them to a purge of the current entity.
            If CLng(m_NewCmd(l_oCnx, "SELECT COUNT(*) FROM AP WHERE IDAP = ? AND VPNAME = ?", CLng(p_arrValues.Item("IDAP").ToString()), Entity_Name).Execute().Fields(0).Value) = 0 Then Throw New ArgumentException("IDAP")

            ' DATATYPE "0" keeps links in AP_GRP, and any other value keeps links in AP_CAT. The
            ' comparison is on the raw text, so "00" takes the category branch.
            If String.Compare(p_arrValues.Item("DATATYPE").ToString(), "0") = 0 Then

                l_strSQL.Remove(0, l_strSQL.Length)
                ' All existing group links of the purge are removed and the IDGRPLST list is then
                ' inserted, so the request replaces the whole set rather than adding to it. When
                ' IDGRPLST is absent, the purge ends with no group links.
                l_strSQL.Append("DELETE FROM AP_GRP WHERE IDAP = ")
                l_strSQL.Append(CLng(p_arrValues.Item("IDAP").ToString))

                l_oCmd.CommandText = l_strSQL.ToString()
                l_oCmd.Execute()

                l_strSQL.Remove(0, l_strSQL.Length)

                If Not (p_arrValues.Item("IDGRPLST") Is Nothing) Then
                    ' IDGRPLST is a comma-separated list, so "4,9,12" gives three inserts. Each
                    ' element goes through CLng, so an empty element, as from "4,,9" or an empty
                    ' string, raises an exception and the whole change takes the catch path.
                    ' Repeated ids are inserted as given.
                    l_arrVal = p_arrValues.Item("IDGRPLST").ToString.Split(","c)
                    For i = 0 To (l_arrVal.Length - 1)
                        l_strSQL.Append("INSERT INTO AP_GRP (IDGRP,IDAP) VALUES(")
                        l_strSQL.Append(CLng(l_arrVal(i)))
                        l_strSQL.Append(",")
                        l_strSQL.Append(CLng(p_arrValues.Item("IDAP").ToString()))
                        l_strSQL.Append(")")

                        l_oCmd.CommandText = l_strSQL.ToString()
                        l_oCmd.Execute()

                        l_strSQL.Remove(0, l_strSQL.Length)
                    Next i
                End If

            Else

                l_strSQL.Remove(0, l_strSQL.Length)
                ' Same replace-all rule as the group branch, applied to AP_CAT and the IDCATLST
                ' list.
                l_strSQL.Append("DELETE FROM AP_CAT WHERE IDAP = ")
                l_strSQL.Append(CLng(p_arrValues.Item("IDAP").ToString))

                l_oCmd.CommandText = l_strSQL.ToString()
                l_oCmd.Execute()

                l_strSQL.Remove(0, l_strSQL.Length)

                If Not (p_arrValues.Item("IDCATLST") Is Nothing) Then
                    ' Parsed like IDGRPLST: one INSERT per comma-separated element, each converted
                    ' by CLng.
                    l_arrVal = p_arrValues.Item("IDCATLST").ToString.Split(","c)
                    For i = 0 To (l_arrVal.Length - 1)
                        l_strSQL.Append("INSERT INTO AP_CAT (IDCAT,IDAP) VALUES(")
                        l_strSQL.Append(CLng(l_arrVal(i)))
                        l_strSQL.Append(",")
                        l_strSQL.Append(CLng(p_arrValues.Item("IDAP").ToString()))
                        l_strSQL.Append(")")

                        l_oCmd.CommandText = l_strSQL.ToString()
                        l_oCmd.Execute()

                        l_strSQL.Remove(0, l_strSQL.Length)
                    Next i
                End If

            End If

            ' The commit and the False result happen only when m_ModTask returns False, which it
            ' does after rewriting the task settings and schedule without an exception.
            If m_ModTask(p_arrValues, l_oCmd) = False Then

                l_oCnx.CommitTrans()

                l_oCmd = Nothing
                l_oCnx.Close()
                l_oCnx = Nothing
                l_strSQL = Nothing
                ImplModPurge = False

            End If

        Catch ex As Exception
            l_strSQL = Nothing
            If IsNothing(l_oCmd) = False Then l_oCmd = Nothing
            ' The connection goes to FreeDbContext with the transaction level, which is 0 if
            ' BeginTrans was never reached, and the message is passed on with code 10007.
            FreeDbContext(Nothing, Nothing, l_oCnx, l_iTrans)
            RaiseComException("[10007]" & ex.Message)
        End Try

    End Function

    '******************************************************************************************
    '* Purpose: Delete auto purge
    '******************************************************************************************
    Public Function ImplDelPurge(ByRef p_arrValues As REQUESTDATA) As Boolean
        ' Deletes the purges chosen by the user, limited to rows with STATUS 0 and APTYPE 1 of the
        ' current entity. The selection arrives in the NB_REF items. After goAsyncMode, the method
        ' either deletes by subquery when NB_REF_ALL is "ALL", excluding the ids in strResultVect,
        ' or deletes the ids listed in arrResult in batches. As in ImplModPurge, False is the
        ' success value.
        Dim l_strSQL As StringBuilder = New StringBuilder("", 1024)
        Dim oRef As String = ""
        Dim oRefRmv As String = ""
        Dim oRefAll As String = ""
        Dim oRefRq As String = ""
        ' Holds a comma-separated id list. In the ALL branch it is the NOT IN list left by
        ' goAsyncMode; in the list branch it is the batch currently being collected.
        Dim strResultVect As StringBuilder = New StringBuilder(String.Empty, 2048)
        ' Read from index 1 upward as "name=value" entries once goAsyncMode has run.
        Dim arrResult As String() = Nothing
        Dim objTool As COMMONPAY.TOOLS = New COMMONPAY.TOOLS
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = New ADODB.Command
        Dim l_iTrans As Integer = 0
        Dim intBcl As Integer
        Dim intLenght As Integer

        Try

            ImplDelPurge = True

            'VARIABLE D'INIT DES OBJETSS CRW & DB
            InitCommand(l_oCmd, True)
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)
            l_oCmd.ActiveConnection = l_oCnx

            '----- GET SELECTION --------

            If Not p_arrValues.Item("NB_REF") Is Nothing Then
                oRef = p_arrValues.Item("NB_REF").ToString()
            End If
            If Not p_arrValues.Item("NB_REF_RMV") Is Nothing Then
                oRefRmv = p_arrValues.Item("NB_REF_RMV").ToString()
            End If
            If Not p_arrValues.Item("NB_REF_ALL") Is Nothing Then
                oRefAll = p_arrValues.Item("NB_REF_ALL").ToString()
            End If
            If Not p_arrValues.Item("NB_REF_RQ") Is Nothing Then
                ' The decoded NB_REF_RQ text is only tested for being non-empty. When it is
                ' non-empty, the subquery actually used is rebuilt by m_GetPurgeIdQuery for the
                ' current entity, so the statement is built from that text and not from the
                ' request.
                oRefRq = objTool.Base64ToTxt(p_arrValues.Item("NB_REF_RQ").ToString)
                If Not String.IsNullOrEmpty(oRefRq) Then oRefRq = m_GetPurgeIdQuery()
            End If

            ' goAsyncMode receives the selection, the command, and the table and key names "AP"
            ' and "AP.IDAP". The code below reads strResultVect and arrResult after it returns. It
            ' runs before BeginTrans, so any statement it issues through l_oCmd is outside the
            ' transaction.
            objTool.goAsyncMode(oRefAll, oRefRq, oRefRmv, oRef, strResultVect, arrResult, l_oCmd, "AP", "AP.IDAP", "", False)

            l_iTrans = l_oCnx.BeginTrans()

            ' NB_REF_ALL equal to "ALL" selects the subquery delete; the comparison is
            ' case-sensitive and the value is not trimmed. Any other value, including empty, uses
            ' the entries in arrResult.
            If String.Compare(oRefAll, "ALL") = 0 Then

                ' Without a subquery the ALL branch deletes nothing, and the empty transaction is
                ' still committed below.
                If Not String.IsNullOrEmpty(oRefRq) Then
                    '-------------  DELETE AP -----------------------------------
                    l_strSQL.Append("DELETE FROM AP ")
                    ' STATUS = 0 limits the delete to purges whose status is 0, so a selected
                    ' purge with STATUS 1 is kept.
                    l_strSQL.Append(" WHERE STATUS = 0 AND AP.APTYPE = 1 AND AP.IDAP in (")
                    l_strSQL.Append(oRefRq)
                    l_strSQL.Append(") AND VPNAME = '")
                    l_strSQL.Append(Entity_Name)
                    l_strSQL.Append("' ")
                    ' The exclusion clause is added only when ids remain in strResultVect, since
                    ' an empty NOT IN list would not be valid SQL.
                    If strResultVect.Length <> 0 Then
                        l_strSQL.Append(" and AP.IDAP not in (")
                        l_strSQL.Append(strResultVect.ToString)
                        l_strSQL.Append(")")
                    End If
                    l_oCmd.CommandText = l_strSQL.ToString()
                    l_oCmd.Execute()

                End If
            Else
                ' Entries start at index 1, so element 0 is never used. An array of one element
                ' deletes nothing, and a Nothing array makes GetLength throw into the catch path.
                For intBcl = 1 To (arrResult.GetLength(0) - 1)

                    ' The id is everything after the first "=". For "ref=42", IndexOf gives 3 and
                    ' Substring(4, 6 - 1 - 3) returns "42". Without "=", IndexOf is -1 and the
                    ' whole entry is taken.
                    intLenght = arrResult(intBcl).IndexOf("="c)

                    ' The comma is written only between ids, so the list never starts or ends with
                    ' one.
                    If strResultVect.Length = 0 Then
                        strResultVect.Append(arrResult(intBcl).Substring(intLenght + 1, arrResult(intBcl).Length - 1 - intLenght))
                    Else
                        strResultVect.Append(",")
                        strResultVect.Append(arrResult(intBcl).Substring(intLenght + 1, arrResult(intBcl).Length - 1 - intLenght))
                    End If

                    ' Ids are deleted in batches: once the list passes 2500 characters, or at the
                    ' last entry, one DELETE runs and the list is cleared. With 6-digit ids plus
                    ' commas, a batch closes at 358 ids, since 7 * 358 - 1 = 2505 is the first
                    ' length above 2500.
                    If strResultVect.Length > 2500 Or intBcl = (arrResult.GetLength(0) - 1) Then

                        '-------------  DELETE AP -----------------------------------
                        l_strSQL.Append("DELETE FROM AP ")
                        l_strSQL.Append(" WHERE STATUS = 0 AND AP.APTYPE = 1 AND AP.IDAP in (")
                        l_strSQL.Append(strResultVect.ToString)
                        l_strSQL.Append(") AND VPNAME = '")
                        l_strSQL.Append(Entity_Name)
                        l_strSQL.Append("'")
                        l_oCmd.CommandText = l_strSQL.ToString()
                        ' The builder is cleared as soon as its text is in CommandText, so the
                        ' next batch starts empty even though Execute has not yet run.
                        l_strSQL.Remove(0, l_strSQL.Length)
                        l_oCmd.Execute()

                        ' Clearing the id list after each batch keeps an id from being sent again
                        ' with the next batch.
                        strResultVect.Remove(0, strResultVect.Length)

                    End If
                Next intBcl
            End If


            ' One commit covers every batch, so no batch is committed until all of them have run.
            l_oCnx.CommitTrans()

            l_oCmd = Nothing
            l_oCnx.Close()
            l_oCnx = Nothing
            l_strSQL = Nothing
            strResultVect = Nothing
            objTool = Nothing
            ImplDelPurge = False

        Catch ex As Exception
            l_strSQL = Nothing
            strResultVect = Nothing
            objTool = Nothing
            If IsNothing(l_oCmd) = False Then l_oCmd = Nothing
            FreeDbContext(Nothing, Nothing, l_oCnx, l_iTrans)
            RaiseComException("[10006]" & ex.Message)
        End Try

    End Function

    '******************************************************************************************
    '* Purpose: UPDATE STATUS AP
    '******************************************************************************************
    Public Function ImplChgStatusPurge(ByRef p_arrValues As REQUESTDATA, ByVal p_iStatus As Integer) As Boolean
        ' Sets STATUS of the selected purges to p_iStatus, with the same selection handling,
        ' batching and transaction as ImplDelPurge. Unlike the delete, no STATUS filter applies,
        ' so every selected APTYPE 1 purge of the entity is updated whatever its current status.
        ' False is the success value.
        Dim l_strSQL As StringBuilder = New StringBuilder("", 1024)
        Dim oRef As String = ""
        Dim oRefRmv As String = ""
        Dim oRefAll As String = ""
        Dim oRefRq As String = ""
        Dim strResultVect As StringBuilder = New StringBuilder(String.Empty, 2048)
        Dim arrResult As String() = Nothing
        Dim objTool As COMMONPAY.TOOLS = New COMMONPAY.TOOLS
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = New ADODB.Command
        Dim l_iTrans As Integer = 0
        Dim intBcl As Integer
        Dim intLenght As Integer

        Try

            ImplChgStatusPurge = True

            'VARIABLE D'INIT DES OBJETSS CRW & DB
            InitCommand(l_oCmd, True)
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)
            l_oCmd.ActiveConnection = l_oCnx

            '----- GET SELECTION --------
            If Not p_arrValues.Item("NB_REF") Is Nothing Then
                oRef = p_arrValues.Item("NB_REF").ToString()
            End If
            If Not p_arrValues.Item("NB_REF_RMV") Is Nothing Then
                oRefRmv = p_arrValues.Item("NB_REF_RMV").ToString()
            End If
            If Not p_arrValues.Item("NB_REF_ALL") Is Nothing Then
                oRefAll = p_arrValues.Item("NB_REF_ALL").ToString()
            End If
            If Not p_arrValues.Item("NB_REF_RQ") Is Nothing Then
                oRefRq = objTool.Base64ToTxt(p_arrValues.Item("NB_REF_RQ").ToString())
                ' Same rule as in ImplDelPurge: the request text only signals that a subquery
                ' selection exists, and the subquery used is rebuilt by m_GetPurgeIdQuery.
                If Not String.IsNullOrEmpty(oRefRq) Then oRefRq = m_GetPurgeIdQuery()
            End If


            ' Runs before BeginTrans, as in ImplDelPurge, so only the updates below are inside the
            ' transaction.
            objTool.goAsyncMode(oRefAll, oRefRq, oRefRmv, oRef, strResultVect, arrResult, l_oCmd, "AP", "AP.IDAP", "", False)

            l_iTrans = l_oCnx.BeginTrans()

            If String.Compare(oRefAll, "ALL") = 0 Then

                If Not String.IsNullOrEmpty(oRefRq) Then
                    '-------------  UPDATE AP ----------------------------
                    l_strSQL.Append("UPDATE AP SET STATUS = ")
                    ' p_iStatus is an Integer, so only its digits and sign enter the statement.
                    l_strSQL.Append(p_iStatus.ToString)
                    l_strSQL.Append(" WHERE AP.APTYPE = 1 AND AP.IDAP in (")
                    l_strSQL.Append(oRefRq)
                    l_strSQL.Append(") AND VPNAME = '")
                    l_strSQL.Append(Entity_Name)
                    l_strSQL.Append("' ")
                    If strResultVect.Length <> 0 Then
                        l_strSQL.Append(" and AP.IDAP not in (")
                        l_strSQL.Append(strResultVect.ToString)
                        l_strSQL.Append(")")
                    End If
                    l_oCmd.CommandText = l_strSQL.ToString()
                    l_oCmd.Execute()

                End If
            Else
                ' Same batch loop as ImplDelPurge: ids are taken after "=" from index 1 on, with
                ' one UPDATE per 2500 characters of ids or at the last entry.
                For intBcl = 1 To (arrResult.GetLength(0) - 1)

                    intLenght = arrResult(intBcl).IndexOf("="c)

                    If strResultVect.Length = 0 Then
                        strResultVect.Append(arrResult(intBcl).Substring(intLenght + 1, arrResult(intBcl).Length - 1 - intLenght))
                    Else
                        strResultVect.Append(",")
                        strResultVect.Append(arrResult(intBcl).Substring(intLenght + 1, arrResult(intBcl).Length - 1 - intLenght))
                    End If

                    If strResultVect.Length > 2500 Or intBcl = (arrResult.GetLength(0) - 1) Then
                        '-------------  UPDATE AP ----------------------------
                        l_strSQL.Append("UPDATE AP SET STATUS = ")
                        l_strSQL.Append(p_iStatus.ToString)
                        l_strSQL.Append(" WHERE AP.APTYPE = 1 AND AP.IDAP in (")
                        l_strSQL.Append(strResultVect.ToString)
                        l_strSQL.Append(") AND VPNAME = '")
                        l_strSQL.Append(Entity_Name)
                        l_strSQL.Append("' ")
                        l_oCmd.CommandText = l_strSQL.ToString()
                        l_strSQL.Remove(0, l_strSQL.Length)
                        l_oCmd.Execute()

                        strResultVect.Remove(0, strResultVect.Length)

                    End If
                Next intBcl
            End If

            ' A single commit covers every batch of updates.
            l_oCnx.CommitTrans()

            l_oCmd = Nothing
            l_oCnx.Close()
            l_oCnx = Nothing
            l_strSQL = Nothing
            strResultVect = Nothing
            objTool = Nothing
            ImplChgStatusPurge = False

        Catch ex As Exception
            l_strSQL = Nothing
            strResultVect = Nothing
            objTool = Nothing
            If IsNothing(l_oCmd) = False Then l_oCmd = Nothing
            FreeDbContext(Nothing, Nothing, l_oCnx, l_iTrans)
            RaiseComException("[10005]" & ex.Message)
        End Try

    End Function

    '******************************************************************************************
    '* Purpose: Query selecting the auto purge ids of the current entity
    '******************************************************************************************
    Private Function m_GetPurgeIdQuery() As String
        ' Builds the subquery of every APTYPE 1 purge id of the current entity, aliased NUMELMNT.
        ' ImplDelPurge and ImplChgStatusPurge place it inside IN (...). ImplLstPurge sends
        ' identical text, Base64 encoded, to the client in nb_ref_rq.
        Dim l_strSQL As StringBuilder = New StringBuilder("", 256)
        l_strSQL.Append("SELECT AP.IDAP AS NUMELMNT FROM AP WHERE AP.APTYPE = 1 AND VPNAME = '")
        l_strSQL.Append(Entity_Name)
        l_strSQL.Append("'")
        Return l_strSQL.ToString()
    End Function

    '******************************************************************************************
    '* Purpose: Return list auto purge
    '******************************************************************************************
    Public Function ImplLstPurge(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String

        ' Returns one page of purges as XML text: a <values> block echoing the selection state,
        ' then the pagination block from GetPagination, then <lstap> with one <row> per purge
        ' carrying its category and group labels. The function value is set only at the end, so it
        ' stays "" when the catch path runs.
        Dim l_xmlDom As StringBuilder = New StringBuilder("", 4096)
        Dim objTool As COMMONPAY.TOOLS = New COMMONPAY.TOOLS
        Dim l_strSQLCount As StringBuilder = New StringBuilder("", 1024)
        Dim l_strSQL As StringBuilder = New StringBuilder("", 1024)
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = New ADODB.Command
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_arrLst As System.Array
        Dim i As Integer
        Dim l_strSQLExecJb As StringBuilder = New StringBuilder("", 256)

        ImplLstPurge = ""

        Try

            'VARIABLE D'INIT DES OBJETSS CRW & DB
            InitCommand(l_oCmd, True)
            ' A client-side cursor lets the recordset below be positioned with Move to the start
            ' of the requested page.
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)
            l_oCmd.ActiveConnection = l_oCnx


            ' The count uses the same WHERE clause as the row query below, so the pagination is
            ' computed over exactly the rows that can be paged.
            l_strSQLCount.Append("SELECT COUNT(*) AS NUMELMNT FROM AP WHERE AP.APTYPE = 1 AND VPNAME = '")
            l_strSQLCount.Append(Entity_Name)
            l_strSQLCount.Append("'")

            l_strSQL.Append("SELECT AP.IDAP,AP.LABEL,AP.DATATYPE,AP.APLEVEL,AP.STATUS FROM AP WHERE AP.APTYPE = 1 AND AP.VPNAME = '")
            l_strSQL.Append(Entity_Name)
            l_strSQL.Append("'")

            l_xmlDom.Append("<values>")
            ' The selection values are echoed back in CDATA sections, and only nb_ref_all is
            ' trimmed.
            l_xmlDom.Append("<nb_ref><![CDATA[")
            l_xmlDom.Append(p_strNbRef)
            l_xmlDom.Append("]]></nb_ref>")
            l_xmlDom.Append("<nb_ref_rmv><![CDATA[")
            l_xmlDom.Append(p_strNbRefRmv)
            l_xmlDom.Append("]]></nb_ref_rmv>")
            l_xmlDom.Append("<nb_ref_all><![CDATA[")
            l_xmlDom.Append(p_NbRefAll.Trim)
            l_xmlDom.Append("]]></nb_ref_all>")
            l_xmlDom.Append("<nb_ref_rq><![CDATA[")
            ' nb_ref_rq carries the same text that m_GetPurgeIdQuery builds, Base64 encoded. When
            ' it returns, ImplDelPurge and ImplChgStatusPurge only check that it decodes to
            ' something and then use their own copy.
            l_strSQLExecJb.Append("SELECT AP.IDAP AS NUMELMNT FROM AP WHERE AP.APTYPE = 1 AND VPNAME = '")
            l_strSQLExecJb.Append(Entity_Name)
            l_strSQLExecJb.Append("'")
            l_xmlDom.Append(objTool.TxtToBase64(l_strSQLExecJb.ToString()))
            l_xmlDom.Append("]]></nb_ref_rq>")
            l_xmlDom.Append("</values>")
            ' GetPagination is given the count query and the command, and the text it returns is
            ' appended after </values>.
            l_xmlDom.Append(objTool.GetPagination(p_strCurrentPage, p_strPageSize, l_strSQLCount.ToString(), l_oCmd, ""))


            l_oCmd.CommandText = l_strSQL.ToString()
            l_strSQL.Remove(0, l_strSQL.Length)
            l_oRs = l_oCmd.Execute()

            If Not l_oRs.EOF Then

                ' Paging skips (page - 1) * size rows and then takes at most size rows: page 3
                ' with size 20 moves past 40 rows and reads rows 41 to 60. Without a current page,
                ' the first size rows are read. Both values pass through CInt, so non-numeric text
                ' raises an exception.
                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    l_oRs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
                    l_arrLst = l_oRs.GetRows(CInt(p_strPageSize))
                Else
                    l_arrLst = l_oRs.GetRows(CInt(p_strPageSize))
                End If

                ' The page recordset is closed before the loop because l_oRs is reused for each
                ' row's label queries.
                l_oRs.Close()
                l_oRs = Nothing

                l_xmlDom.Append("<lstap>")

                ' GetRows returns a two-dimensional array indexed (field, row), so dimension 1
                ' counts rows. Field indexes follow the SELECT order: 0 IDAP, 1 LABEL, 2 DATATYPE,
                ' 3 APLEVEL, 4 STATUS.
                For i = 0 To l_arrLst.GetLength(1) - 1

                    l_xmlDom.Append("<row>")
                    l_xmlDom.Append("<id>" & l_arrLst.GetValue(0, i).ToString() & "</id>")
                    ' Only the label is wrapped in CDATA. A NULL column yields an empty element,
                    ' because DBNull converts to an empty string.
                    l_xmlDom.Append("<label><![CDATA[" & l_arrLst.GetValue(1, i).ToString() & "]]></label>")
                    l_xmlDom.Append("<datatype>" & l_arrLst.GetValue(2, i).ToString() & "</datatype>")
                    l_xmlDom.Append("<level>" & l_arrLst.GetValue(3, i).ToString() & "</level>")
                    l_xmlDom.Append("<status>" & l_arrLst.GetValue(4, i).ToString() & "</status>")

                    l_xmlDom.Append("<lstcat>")

                    '------- Liste categories ------------
                    l_strSQL.Append("SELECT CAT_TRANS_PAY.LIBELLE FROM CAT_TRANS_PAY,AP_CAT WHERE AP_CAT.IDCAT = CAT_TRANS_PAY.IDCAT AND CAT_TRANS_PAY.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
                    l_strSQL.Append(User_Name)
                    l_strSQL.Append("') AND IDAP = ")
                    l_strSQL.Append(l_arrLst.GetValue(0, i).ToString)
                    l_strSQL.Append(" AND CAT_TRANS_PAY.VPNAME = '")
                    l_strSQL.Append(Entity_Name)
                    l_strSQL.Append("'")

                    l_oCmd.CommandText = l_strSQL.ToString()
                    l_strSQL.Remove(0, l_strSQL.Length)
                    l_oRs = l_oCmd.Execute()

                    While Not l_oRs.EOF
                        ' One <n> element per label, in the order the database returns them.
                        l_xmlDom.Append("<n><![CDATA[" & l_oRs.Fields("LIBELLE").Value.ToString() & "]]></n>")
                        l_oRs.MoveNext()
                    End While

                    l_oRs.Close()
                    l_oRs = Nothing

                    l_xmlDom.Append("</lstcat>")

                    l_xmlDom.Append("<lstgrp>")

                    '------- Liste groupe ------------
                    l_strSQL.Append("SELECT GRP_BENEF.LIBELLE FROM GRP_BENEF,AP_GRP WHERE AP_GRP.IDGRP = GRP_BENEF.IDGRP AND GRP_BENEF.IDGRP not in (select IDGRP from AUTOACCBENE where VUNAME='")
                    l_strSQL.Append(User_Name)
                    l_strSQL.Append("') AND IDAP = ")
                    l_strSQL.Append(l_arrLst.GetValue(0, i).ToString)
                    l_strSQL.Append(" AND GRP_BENEF.VPNAME = '")
                    l_strSQL.Append(Entity_Name)
                    l_strSQL.Append("'")

                    l_oCmd.CommandText = l_strSQL.ToString()
                    l_strSQL.Remove(0, l_strSQL.Length)
                    l_oRs = l_oCmd.Execute()

                    While Not l_oRs.EOF
                        l_xmlDom.Append("<n><![CDATA[" & l_oRs.Fields("LIBELLE").Value.ToString() & "]]></n>")
                        l_oRs.MoveNext()
                    End While

                    l_oRs.Close()
                    l_oRs = Nothing

                    l_xmlDom.Append("</lstgrp>")

                    l_xmlDom.Append("</row>")

                Next

                l_xmlDom.Append("</lstap>")
            Else
                ' With no rows, the <lstap> element is omitted entirely, so the result ends after
                ' the pagination block.
                l_oRs.Close()
                l_oRs = Nothing
            End If

            l_oCmd = Nothing
            l_oCnx.Close()
            l_oCnx = Nothing

            l_strSQLCount = Nothing
            l_strSQL = Nothing
            objTool = Nothing
            l_strSQLExecJb = Nothing

            ImplLstPurge = l_xmlDom.ToString()

        Catch ex As Exception
            ' The open recordset, if any, is passed along with 0 as the transaction level, because
            ' this method never begins a transaction.
            FreeDbContext(l_oRs, Nothing, l_oCnx, 0)
            If IsNothing(l_oCmd) = False Then l_oCmd = Nothing
            l_strSQLCount = Nothing
            l_strSQL = Nothing
            objTool = Nothing
            l_strSQLExecJb = Nothing
            RaiseComException("[10000] " & ex.Message)
        End Try

    End Function

    '******************************************************************************************
    '* Purpose: Get the default add layout
    '******************************************************************************************
    Private Sub m_ViewAddPurge(ByRef p_strXml As StringBuilder, ByVal p_strIdAp As String, ByRef p_oCmd As ADODB.Command)
        ' Appends the default form values for a new purge, all derived from the current date. When
        ' an id is given, it shows that purge instead through m_ViewModPurge. p_strXml is only
        ' appended to, never replaced.
        Dim p_oCurrency As New SERVEROBRLib.currency
        Dim l_dtCurrentDate As Date = New Date

        Try

            If String.IsNullOrEmpty(p_strIdAp) Then

                p_strXml.Append("<values>")
                p_strXml.Append("<p0_nb_days>1</p0_nb_days>")

                p_strXml.Append("<p1_week>1</p1_week>")
                ' Date.Now is read once, so every default below comes from the same instant.
                l_dtCurrentDate = Date.Now()
                ' Only the p1_ day tag for today's weekday is emitted, so on a Thursday only
                ' <p1_jeu/> appears. These are the lower-case forms of the P1_ names stored by
                ' m_insertStartTask, which m_ViewModTask lower-cases when reading them back.
                If l_dtCurrentDate.DayOfWeek = DayOfWeek.Monday Then
                    p_strXml.Append("<p1_lun/>")
                ElseIf l_dtCurrentDate.DayOfWeek = DayOfWeek.Tuesday Then
                    p_strXml.Append("<p1_mar/>")
                ElseIf l_dtCurrentDate.DayOfWeek = DayOfWeek.Wednesday Then
                    p_strXml.Append("<p1_mer/>")
                ElseIf l_dtCurrentDate.DayOfWeek = DayOfWeek.Thursday Then
                    p_strXml.Append("<p1_jeu/>")
                ElseIf l_dtCurrentDate.DayOfWeek = DayOfWeek.Friday Then
                    p_strXml.Append("<p1_ven/>")
                ElseIf l_dtCurrentDate.DayOfWeek = DayOfWeek.Saturday Then
                    p_strXml.Append("<p1_sam/>")
                ElseIf l_dtCurrentDate.DayOfWeek = DayOfWeek.Sunday Then
                    p_strXml.Append("<p1_dim/>")
                End If

                p_strXml.Append("<p2_numday>")
                ' The custom format "dd" pads the day to two digits, so the 7th gives "07"; "MM"
                ' does the same for the month.
                p_strXml.Append(l_dtCurrentDate.ToString("dd"))
                p_strXml.Append("</p2_numday>")
                p_strXml.Append("<p2_numday_month>1</p2_numday_month>")
                p_strXml.Append("<p2_days>")
                ' CInt of DayOfWeek gives 0 for Sunday through 6 for Saturday, so a Wednesday
                ' writes 3.
                p_strXml.Append(CInt(l_dtCurrentDate.DayOfWeek))
                p_strXml.Append("</p2_days>")
                p_strXml.Append("<p2_nieme>1</p2_nieme>")
                p_strXml.Append("<p2_nieme_month>1</p2_nieme_month>")

                p_strXml.Append("<p3_days_0>")
                p_strXml.Append(l_dtCurrentDate.ToString("dd"))
                p_strXml.Append("</p3_days_0>")
                p_strXml.Append("<p3_month_0>")
                p_strXml.Append(l_dtCurrentDate.ToString("MM"))
                p_strXml.Append("</p3_month_0>")

                p_strXml.Append("<p3_nieme>1</p3_nieme>")
                p_strXml.Append("<p3_days_1>")
                p_strXml.Append(CInt(l_dtCurrentDate.DayOfWeek))
                p_strXml.Append("</p3_days_1>")
                p_strXml.Append("<p3_month_1>")
                p_strXml.Append(l_dtCurrentDate.ToString("MM"))
                p_strXml.Append("</p3_month_1>")

                ' Under the US locale id the start and end dates are written month first,
                ' otherwise day first. Day 5 of month 3 gives 03/05 or 05/03, followed by the
                ' year. m_insertStartTask splits a submitted date on "/" using the same rule, so
                ' the two must stay in step.
                If GetThreadLocale() = CLocaleId.CEnglish_United_States Then

                    p_strXml.Append("<startdate>")
                    p_strXml.Append(l_dtCurrentDate.ToString("MM/dd/yyyy"))
                    p_strXml.Append("</startdate>")

                    p_strXml.Append("<enddate>")
                    p_strXml.Append(l_dtCurrentDate.ToString("MM/dd/yyyy"))
                    p_strXml.Append("</enddate>")

                Else

                    p_strXml.Append("<startdate>")
                    p_strXml.Append(l_dtCurrentDate.ToString("dd/MM/yyyy"))
                    p_strXml.Append("</startdate>")

                    p_strXml.Append("<enddate>")
                    p_strXml.Append(l_dtCurrentDate.ToString("dd/MM/yyyy"))
                    p_strXml.Append("</enddate>")

                End If

                p_strXml.Append("</values>")

            Else
                ' With an id, the add view becomes the modify view, so ADD with an existing id
                ' returns that purge's stored values.
                m_ViewModPurge(p_strXml, p_strIdAp, p_oCmd)
            End If


            l_dtCurrentDate = Nothing

        Catch ex As Exception
            l_dtCurrentDate = Nothing
            RaiseComException("[10002] " & ex.Message)
        End Try


    End Sub

    '******************************************************************************************
    '* Purpose: Get the default mod layout
    '******************************************************************************************
    Private Sub m_ViewModPurge(ByRef p_strXml As StringBuilder, ByVal p_strIdAp As String, ByRef p_oCmd As ADODB.Command)
        ' Appends the stored purge and its task for p_strIdAp: an <ap> block with the AP columns,
        ' then a <values> block filled by m_ViewModTask. Because of the inner join with AP_TASK, a
        ' purge without a task row produces no output at all.
        Dim l_strSQL As StringBuilder = New StringBuilder("", 1024)
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_arrValues As System.Array
        Dim p_oCurrency As New SERVEROBRLib.currency


        Try

            l_strSQL.Append("SELECT AP.IDAP,AP.LABEL,AP.DATATYPE,AP.STATUS,AP_TASK.IDTASK FROM AP,AP_TASK WHERE AP.IDAP = AP_TASK.IDAP AND AP.APTYPE = 1 AND AP.VPNAME = '")
            l_strSQL.Append(Entity_Name)
            l_strSQL.Append("' AND AP.IDAP = ")
            ' CLng limits the id to a number in this query. The same text p_strIdAp is later
            ' handed to m_ViewModTask unchanged.
            l_strSQL.Append(CLng(p_strIdAp))

            'Set the command text with the SQL statement.
            p_oCmd.CommandText = l_strSQL.ToString()
            l_strSQL.Remove(0, l_strSQL.Length)
            l_oRs = p_oCmd.Execute()

            If Not l_oRs.EOF Then

                ' GetRows reads every matching row, but only row 0 is used. Field 4 is the IDTASK
                ' passed on to m_ViewModTask.
                l_arrValues = l_oRs.GetRows()
                l_oRs.Close()
                l_oRs = Nothing

                p_strXml.Append("<ap>")

                p_strXml.Append("<values>")
                p_strXml.Append("<id>" & l_arrValues.GetValue(0, 0).ToString() & "</id>")
                p_strXml.Append("<label><![CDATA[" & l_arrValues.GetValue(1, 0).ToString() & "]]></label>")
                p_strXml.Append("<datatype>" & l_arrValues.GetValue(2, 0).ToString() & "</datatype>")
                p_strXml.Append("<status>" & l_arrValues.GetValue(3, 0).ToString() & "</status>")
                p_strXml.Append("</values>")

                p_strXml.Append("</ap>")

                p_strXml.Append("<values>")

                ' m_ViewModTask appends inside this <values> element, using the same tag names
                ' that m_ViewAddPurge writes as defaults.
                m_ViewModTask(p_oCmd, p_strXml, p_strIdAp, l_arrValues.GetValue(4, 0).ToString())

                p_strXml.Append("</values>")

            Else
                ' No match appends nothing, leaving the caller's XML with only what it already
                ' held.
                l_oRs.Close()
                l_oRs = Nothing
            End If

            l_strSQL = Nothing

        Catch ex As Exception
            If IsNothing(l_oRs) = False Then l_oRs = Nothing
            l_strSQL = Nothing
            RaiseComException("[10003]" & ex.Message)
        End Try

    End Sub

    '******************************************************************************************
    '* Purpose: View a auto purge
    '******************************************************************************************
    Public Function ImplViewPurge(ByVal p_strCmd As String, ByVal p_strIdAp As String) As String

        ' Builds the view XML for one purge form: what GetLstNotif writes, then a <cmd> echo, then
        ' the add or modify values. Here l_strSQL holds XML, not SQL. Commands other than "ADD"
        ' and "MOD", compared case-sensitively, return just the first two parts.
        Dim l_strSQL As StringBuilder = New StringBuilder("", 4096)
        Dim objTool As COMMONPAY.TOOLS = New COMMONPAY.TOOLS
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = New ADODB.Command

        ImplViewPurge = ""

        Try

            'VARIABLE D'INIT DES OBJETSS CRW & DB
            InitCommand(l_oCmd, True)
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)
            l_oCmd.ActiveConnection = l_oCnx

            ' GetLstNotif receives the builder before anything else is appended, so its output
            ' precedes <cmd>.
            objTool.GetLstNotif(l_oCmd, l_strSQL, Entity_Name)

            l_strSQL.Append("<cmd>" & p_strCmd & "</cmd>")

            If String.Compare(p_strCmd, "ADD") = 0 Then
                m_ViewAddPurge(l_strSQL, p_strIdAp, l_oCmd)
            ElseIf String.Compare(p_strCmd, "MOD") = 0 Then
                m_ViewModPurge(l_strSQL, p_strIdAp, l_oCmd)
            End If

            l_oCmd = Nothing
            l_oCnx.Close()
            l_oCnx = Nothing
            objTool = Nothing

            ImplViewPurge = l_strSQL.ToString()

        Catch ex As Exception
            objTool = Nothing
            If IsNothing(l_oCmd) = False Then l_oCmd = Nothing
            ' No transaction is opened in this method, hence the 0.
            FreeDbContext(Nothing, Nothing, l_oCnx, 0)
            RaiseComException("[10001]" & ex.Message)
        End Try

    End Function

    '******************************************************************************************
    '* Purpose: Create & maintain a auto purge
    '******************************************************************************************
    Public Function ImplCreatePurge(ByRef p_arrValues As REQUESTDATA) As Long

        ' Creates a purge and its task in one transaction and returns the new IDAP, or 0 when the
        ' catch path runs. Database-generated ids are recovered by reading each row back through
        ' its RECDATE and RANDOM values: first for AP here, then for AP_TASK and AP_TASK_CAL in
        ' the helpers.
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = New ADODB.Command
        Dim l_iTrans As Integer = 0
        Dim l_strSQL As StringBuilder = New StringBuilder("", 4096)
        Dim l_dtCurrentDate As Date = New Date
        Dim l_strCurrentDate As String
        Dim l_strRandom As String
        Dim l_lngIdAp As Long
        Dim l_arrVal() As String
        Dim i As Integer

        Dim l_oRandom As Random = New Random()

        ImplCreatePurge = 0L

        Try

            'VARIABLE D'INIT DES OBJETS CRW & DB
            InitCommand(l_oCmd, True)
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)
            ' BeginTrans comes before the command is bound, so the AP insert, the link inserts and
            ' everything m_CreateTask runs share the transaction.
            l_iTrans = l_oCnx.BeginTrans()
            l_oCmd.ActiveConnection = l_oCnx

            '-------------  INSERT AP -----------------------------------
            l_dtCurrentDate = Date.Now()
            ' The backslashes make t, s and the quotes literal. With invariant digits, the result
            ' is an ODBC timestamp literal of the form {ts 'yyyy-MM-dd HH:mm:ss'} that can be
            ' placed straight into the statement.
            l_strCurrentDate = l_dtCurrentDate.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            l_dtCurrentDate = Nothing

            '------- CREATE RANDOM NUMBER -------------
            Dim l_iMyRandom As Integer = l_oRandom.Next(l_oRandom.GetHashCode() And Integer.MaxValue)
            l_strRandom = l_iMyRandom.ToString()
            l_oRandom = Nothing

            ' The new row gets APTYPE 1 and is tied to the current entity through VPNAME.
            l_strSQL.Append("INSERT INTO AP (RECDATE,RANDOM,APTYPE,STATUS,VPNAME,LABEL,DATATYPE) values (")
            l_strSQL.Append(l_strCurrentDate)
            l_strSQL.Append(",")
            l_strSQL.Append(l_strRandom)
            l_strSQL.Append(",1,")
            ' As in ImplModPurge, STATUS is 1 whenever APSTATUS is present, whatever its value.
            If p_arrValues.Item("APSTATUS") Is Nothing Then l_strSQL.Append("0,'") Else l_strSQL.Append("1,'")
            l_strSQL.Append(Entity_Name)
            l_strSQL.Append("',N'")
            ' Single quotes in the label are doubled, and the N prefix makes it a Unicode literal,
            ' so O'Neil is written N'O''Neil'.
            l_strSQL.Append(p_arrValues.Item("APLABEL").ToString.Replace("'", "''"))
            l_strSQL.Append("',")
            ' DATATYPE passes through CLng here, while its raw text is compared with "0" below and
            ' with "0" and "20" in m_insertPurge.
            l_strSQL.Append(CLng(p_arrValues.Item("DATATYPE").ToString()))
            l_strSQL.Append(")")

            l_oCmd.CommandText = l_strSQL.ToString()
            l_oCmd.Execute()

            l_strSQL.Remove(0, l_strSQL.Length)

            ' The new IDAP is found again by the same timestamp literal and random number that
            ' were just inserted; this pair is the only key used to locate the row.
            l_strSQL.Append("SELECT IDAP FROM AP WHERE RECDATE = ")
            l_strSQL.Append(l_strCurrentDate)
            l_strSQL.Append("AND RANDOM = ")
            l_strSQL.Append(l_strRandom)

            l_oCmd.CommandText = l_strSQL.ToString()
            ' With Option Strict Off, the field value is converted to Long implicitly.
            l_lngIdAp = l_oCmd.Execute().Fields(0).Value

            l_strSQL.Remove(0, l_strSQL.Length)

            ' As in ImplModPurge, "0" links groups and every other value links categories. The new
            ' id, not a request value, is used as IDAP.
            If String.Compare(p_arrValues.Item("DATATYPE").ToString(), "0") = 0 Then

                If Not (p_arrValues.Item("IDGRPLST") Is Nothing) Then
                    l_arrVal = p_arrValues.Item("IDGRPLST").ToString.Split(","c)
                    For i = 0 To (l_arrVal.Length - 1)
                        l_strSQL.Append("INSERT INTO AP_GRP (IDGRP,IDAP) VALUES(")
                        l_strSQL.Append(CLng(l_arrVal(i)))
                        l_strSQL.Append(",")
                        l_strSQL.Append(l_lngIdAp.ToString())
                        l_strSQL.Append(")")

                        l_oCmd.CommandText = l_strSQL.ToString()
                        l_oCmd.Execute()

                        l_strSQL.Remove(0, l_strSQL.Length)
                    Next i
                End If

            Else

                If Not (p_arrValues.Item("IDCATLST") Is Nothing) Then
                    l_arrVal = p_arrValues.Item("IDCATLST").ToString.Split(","c)
                    For i = 0 To (l_arrVal.Length - 1)
                        l_strSQL.Append("INSERT INTO AP_CAT (IDCAT,IDAP) VALUES(")
                        l_strSQL.Append(CLng(l_arrVal(i)))
                        l_strSQL.Append(",")
                        l_strSQL.Append(l_lngIdAp.ToString())
                        l_strSQL.Append(")")

                        l_oCmd.CommandText = l_strSQL.ToString()
                        l_oCmd.Execute()

                        l_strSQL.Remove(0, l_strSQL.Length)
                    Next i
                End If

            End If


            ' The task is created after the AP row and its links because it needs the new IDAP.
            ' Its returned id is not used here.
            m_CreateTask(p_arrValues, l_oCmd, l_lngIdAp)

            ' The commit happens only after m_CreateTask has also written the task settings and
            ' schedule.
            l_oCnx.CommitTrans()

            l_strSQL = Nothing
            l_oCmd = Nothing
            l_oCnx.Close()
            l_oCnx = Nothing
            ImplCreatePurge = l_lngIdAp

        Catch ex As Exception
            l_strSQL = Nothing
            l_dtCurrentDate = Nothing
            l_oRandom = Nothing
            If IsNothing(l_oCmd) = False Then l_oCmd = Nothing
            FreeDbContext(Nothing, Nothing, l_oCnx, l_iTrans)
            RaiseComException("[10004]" & ex.Message)
        End Try

    End Function

    '******************************************************************************************
    '* Purpose: Create task of AP
    '******************************************************************************************
    Private Function m_CreateTask(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal l_lngIdAp As Long) As Long

        ' Adds the single AP_TASK row of a new purge, then fills its settings with m_insertPurge
        ' and its schedule with m_insertStartTask. All of this runs through the caller's command,
        ' and so inside the caller's transaction. It returns the IDTASK read back into l_lngIdCal.
        Dim p_strSQL As StringBuilder = New StringBuilder("", 4096)
        Dim l_dtCurrentDate As Date = New Date
        Dim l_strCurrentDate As String
        Dim l_strRandom As String
        Dim l_oRandom As Random = New Random()
        Dim l_lngIdCal As Long

        m_CreateTask = 0L

        Try

            '-------------  INSERT AP -----------------------------------
            l_dtCurrentDate = Date.Now()
            l_strCurrentDate = l_dtCurrentDate.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            l_dtCurrentDate = Nothing

            '------- CREATE RANDOM NUMBER -------------
            Dim l_intMyRandom As Integer = l_oRandom.Next(l_oRandom.GetHashCode() And Integer.MaxValue)
            l_strRandom = l_intMyRandom.ToString()
            l_oRandom = Nothing

            ' TASKPOS 1, TASKTYPE 10 and RUNTASK 0 are fixed for every purge task. The label is
            ' "TASK PURGE " followed by the IDAP, so IDAP 57 gives "TASK PURGE 57".
            p_strSQL.Append("INSERT INTO AP_TASK (IDAP,RECDATE,RANDOM,TASKPOS,LABEL,TASKTYPE,RUNTASK) VALUES (")
            p_strSQL.Append(l_lngIdAp.ToString())
            p_strSQL.Append(",")
            p_strSQL.Append(l_strCurrentDate)
            p_strSQL.Append(",")
            p_strSQL.Append(l_strRandom)
            p_strSQL.Append(",1,'TASK PURGE ")
            p_strSQL.Append(l_lngIdAp.ToString())
            p_strSQL.Append("',10,0)")

            'Set the command text with the SQL statement.
            p_oCmd.CommandText = p_strSQL.ToString()
            'Call the Execute method.
            p_oCmd.Execute()

            p_strSQL.Remove(0, p_strSQL.Length)

            ' The new IDTASK is read back by this call's own timestamp and random number, which
            ' are generated independently of those of the AP row.
            p_strSQL.Append("SELECT IDTASK FROM AP_TASK WHERE RECDATE = ")
            p_strSQL.Append(l_strCurrentDate)
            p_strSQL.Append(" AND RANDOM = ")
            p_strSQL.Append(l_strRandom)

            p_oCmd.CommandText = p_strSQL.ToString()
            l_lngIdCal = p_oCmd.Execute().Fields(0).Value

            ' Settings are written before the schedule. Each helper first deletes what the task
            ' already holds, so the same pair also serves m_ModTask for existing tasks.
            p_strSQL.Remove(0, p_strSQL.Length)

            'Incremental purge
            m_insertPurge(p_arrValues, p_oCmd, l_lngIdCal)

            'Start date
            m_insertStartTask(p_arrValues, p_oCmd, l_lngIdCal)

            p_strSQL = Nothing
            m_CreateTask = l_lngIdCal

        Catch ex As Exception
            p_strSQL = Nothing
            l_dtCurrentDate = Nothing
            l_oRandom = Nothing
            RaiseComException("[10008]" & ex.Message)
        End Try

    End Function

    '******************************************************************************************
    '* Purpose: Create start date task of AP
    '******************************************************************************************
    Private Sub m_insertStartTask(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)

        ' Replaces the task's schedule: one AP_TASK_CAL row holding the start date and hour and
        ' the period type, then AP_TASK_CAL_DATA rows for the options of that period and for the
        ' end condition. An absent optional item simply adds no row.
        Dim l_strSQL As StringBuilder = New StringBuilder("", 4096)
        Dim l_dtCurrentDate As Date = New Date
        Dim l_strCurrentDate As String
        Dim l_strRandom As String
        Dim l_oRandom As Random = New Random()
        Dim l_lngIdCal As Long
        Dim l_arrDate() As String

        Try

            ' Deleting first leaves a single calendar row for the task when m_ModTask rewrites an
            ' existing schedule.
            l_strSQL.Append("DELETE FROM AP_TASK_CAL WHERE IDTASK = ")
            l_strSQL.Append(p_lngIdTask.ToString())

            p_oCmd.CommandText = l_strSQL.ToString()
            p_oCmd.Execute()

            l_strSQL.Remove(0, l_strSQL.Length)

            '-------------  HISTORIQUE -----------------------------------
            l_dtCurrentDate = Date.Now()
            ' Same timestamp literal and random key pattern as ImplCreatePurge, used to read back
            ' the new IDCAL.
            l_strCurrentDate = l_dtCurrentDate.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            l_dtCurrentDate = Nothing

            '------- CREATE RANDOM NUMBER -------------
            Dim l_intMyRandom As Integer = l_oRandom.Next(l_oRandom.GetHashCode() And Integer.MaxValue)
            l_strRandom = l_intMyRandom.ToString()
            l_oRandom = Nothing

            ' STARTDATE is split on "/" into parts whose day and month order depends on the
            ' locale, and the check accepts parts made only of digits. An empty part passes, since
            ' All is True on an empty string. Fewer than three parts raise an exception when part
            ' 2 is read.
            l_arrDate = p_arrValues.Item("STARTDATE").ToString().Split("/"c)
            If Not l_arrDate.All(Function(l_strPart) l_strPart.All(AddressOf Char.IsDigit)) Then Throw New FormatException("STARTDATE")
            ' STARTHOUR may hold only digits and colons, so "09:30" is accepted and becomes
            ' 09:30:00 once ":00" is added.
            If Not p_arrValues.Item("STARTHOUR").ToString().All(Function(l_chr) Char.IsDigit(l_chr) OrElse l_chr = ":"c) Then Throw New FormatException("STARTHOUR")

            l_strSQL.Append("INSERT INTO AP_TASK_CAL (IDTASK,RECDATE,RANDOM,STARTDAYHOUR,CALTYPE) VALUES (")
            l_strSQL.Append(p_lngIdTask.ToString())
            l_strSQL.Append(",")
            l_strSQL.Append(l_strCurrentDate)
            l_strSQL.Append(",")
            l_strSQL.Append(l_strRandom)
            l_strSQL.Append(",")
            ' Writes the start as {ts 'year-month-day hour:00'}, with the year taken from part 2.
            ' Under the US locale, part 0 is the month and part 1 the day; otherwise the reverse.
            ' One-digit parts get a leading zero. A non-US "5/3/Y" therefore gives Y-03-05, and a
            ' US "5/3/Y" gives Y-05-03.
            l_strSQL.Append("{ts '")
            l_strSQL.Append(l_arrDate(2))
            l_strSQL.Append("-")
            If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                If l_arrDate(0).Length = 1 Then l_strSQL.Append("0")
                l_strSQL.Append(l_arrDate(0))
                l_strSQL.Append("-")
                If l_arrDate(1).Length = 1 Then l_strSQL.Append("0")
                l_strSQL.Append(l_arrDate(1))
            Else
                If l_arrDate(1).Length = 1 Then l_strSQL.Append("0")
                l_strSQL.Append(l_arrDate(1))
                l_strSQL.Append("-")
                If l_arrDate(0).Length = 1 Then l_strSQL.Append("0")
                l_strSQL.Append(l_arrDate(0))
            End If
            l_strSQL.Append(" ")
            l_strSQL.Append(p_arrValues.Item("STARTHOUR").ToString())
            l_strSQL.Append(":00'}")
            l_strSQL.Append(",")
            ' PERIOD is stored as CALTYPE through CLng, while the branches below compare its raw
            ' text with "0" to "3".
            l_strSQL.Append(CLng(p_arrValues.Item("PERIOD").ToString()))
            l_strSQL.Append(")")

            p_oCmd.CommandText = l_strSQL.ToString()
            p_oCmd.Execute()

            l_strSQL.Remove(0, l_strSQL.Length)

            l_strSQL.Append("SELECT IDCAL FROM AP_TASK_CAL WHERE RECDATE = ")
            l_strSQL.Append(l_strCurrentDate)
            l_strSQL.Append(" AND RANDOM = ")
            l_strSQL.Append(l_strRandom)

            p_oCmd.CommandText = l_strSQL.ToString()
            ' The new IDCAL, read back by timestamp and random number, keys every AP_TASK_CAL_DATA
            ' row written below.
            l_lngIdCal = p_oCmd.Execute().Fields(0).Value

            l_strSQL.Remove(0, l_strSQL.Length)

            '-------------  INSERT AP CAL DATA -----------------------------------
            If String.Compare(p_arrValues.Item("PERIOD").ToString(), "0") = 0 Then

                If Not p_arrValues.Item("P0_DAYS") Is Nothing Then

                    ' PERIOD "0" stores P0_DAYS. When P0_DAYS is "0", it also stores the day count
                    ' P0_NB_DAYS, the only value kept in TINTEGER rather than TSHORT.
                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P0_DAYS',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P0_DAYS").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                    If String.Compare(p_arrValues.Item("P0_DAYS").ToString(), "0") = 0 _
                    AndAlso Not p_arrValues.Item("P0_NB_DAYS") Is Nothing Then
                        'Nombre de jours
                        l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TINTEGER) VALUES ('P0_NB_DAYS',")
                        l_strSQL.Append(l_lngIdCal.ToString())
                        l_strSQL.Append(",")
                        l_strSQL.Append(CLng(p_arrValues.Item("P0_NB_DAYS").ToString()))
                        l_strSQL.Append(")")

                        p_oCmd.CommandText = l_strSQL.ToString()
                        p_oCmd.Execute()

                        l_strSQL.Remove(0, l_strSQL.Length)
                    End If


                End If

            ElseIf String.Compare(p_arrValues.Item("PERIOD").ToString(), "1") = 0 Then

                If Not p_arrValues.Item("P1_WEEK") Is Nothing Then

                    ' PERIOD "1" stores P1_WEEK and one row for each weekday item present, P1_LUN
                    ' to P1_DIM, each with its CLng value.
                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_WEEK',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P1_WEEK").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                End If

                If Not p_arrValues.Item("P1_LUN") Is Nothing Then

                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_LUN',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P1_LUN").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                End If
                If Not p_arrValues.Item("P1_MAR") Is Nothing Then

                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_MAR',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P1_MAR").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                End If
                If Not p_arrValues.Item("P1_MER") Is Nothing Then

                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_MER',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P1_MER").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                End If
                If Not p_arrValues.Item("P1_JEU") Is Nothing Then

                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_JEU',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P1_JEU").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                End If
                If Not p_arrValues.Item("P1_VEN") Is Nothing Then

                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_VEN',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P1_VEN").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                End If
                If Not p_arrValues.Item("P1_SAM") Is Nothing Then

                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_SAM',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P1_SAM").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                End If
                If Not p_arrValues.Item("P1_DIM") Is Nothing Then

                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_DIM',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P1_DIM").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                End If

            ElseIf String.Compare(p_arrValues.Item("PERIOD").ToString(), "2") = 0 Then

                If Not p_arrValues.Item("P2_MONTH") Is Nothing Then

                    ' PERIOD "2" uses P2_MONTH to select the sub-options. "0" stores P2_NUMDAY and
                    ' P2_NUMDAY_MONTH, "1" stores P2_NIEME, P2_DAYS and P2_NIEME_MONTH, and any
                    ' other P2_MONTH value stores only P2_MONTH itself.
                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_MONTH',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P2_MONTH").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                    If String.Compare(p_arrValues.Item("P2_MONTH").ToString(), "0") = 0 Then

                        If Not p_arrValues.Item("P2_NUMDAY") Is Nothing Then

                            l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_NUMDAY',")
                            l_strSQL.Append(l_lngIdCal.ToString())
                            l_strSQL.Append(",")
                            l_strSQL.Append(CLng(p_arrValues.Item("P2_NUMDAY").ToString()))
                            l_strSQL.Append(")")

                            p_oCmd.CommandText = l_strSQL.ToString()
                            p_oCmd.Execute()

                            l_strSQL.Remove(0, l_strSQL.Length)

                        End If

                        If Not p_arrValues.Item("P2_NUMDAY_MONTH") Is Nothing Then

                            l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_NUMDAY_MONTH',")
                            l_strSQL.Append(l_lngIdCal.ToString())
                            l_strSQL.Append(",")
                            l_strSQL.Append(CLng(p_arrValues.Item("P2_NUMDAY_MONTH").ToString()))
                            l_strSQL.Append(")")

                            p_oCmd.CommandText = l_strSQL.ToString()
                            p_oCmd.Execute()

                            l_strSQL.Remove(0, l_strSQL.Length)

                        End If

                    ElseIf String.Compare(p_arrValues.Item("P2_MONTH").ToString(), "1") = 0 Then

                        If Not p_arrValues.Item("P2_NIEME") Is Nothing Then

                            l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_NIEME',")
                            l_strSQL.Append(l_lngIdCal.ToString())
                            l_strSQL.Append(",")
                            l_strSQL.Append(CLng(p_arrValues.Item("P2_NIEME").ToString()))
                            l_strSQL.Append(")")

                            p_oCmd.CommandText = l_strSQL.ToString()
                            p_oCmd.Execute()

                            l_strSQL.Remove(0, l_strSQL.Length)

                        End If

                        If Not p_arrValues.Item("P2_DAYS") Is Nothing Then

                            l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_DAYS',")
                            l_strSQL.Append(l_lngIdCal.ToString())
                            l_strSQL.Append(",")
                            l_strSQL.Append(CLng(p_arrValues.Item("P2_DAYS").ToString()))
                            l_strSQL.Append(")")

                            p_oCmd.CommandText = l_strSQL.ToString()
                            p_oCmd.Execute()

                            l_strSQL.Remove(0, l_strSQL.Length)

                        End If

                        If Not p_arrValues.Item("P2_NIEME_MONTH") Is Nothing Then

                            l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_NIEME_MONTH',")
                            l_strSQL.Append(l_lngIdCal.ToString())
                            l_strSQL.Append(",")
                            l_strSQL.Append(CLng(p_arrValues.Item("P2_NIEME_MONTH").ToString()))
                            l_strSQL.Append(")")

                            p_oCmd.CommandText = l_strSQL.ToString()
                            p_oCmd.Execute()

                            l_strSQL.Remove(0, l_strSQL.Length)

                        End If

                    End If

                End If

            ElseIf String.Compare(p_arrValues.Item("PERIOD").ToString(), "3") = 0 Then

                If Not p_arrValues.Item("P3_YEAR") Is Nothing Then

                    ' PERIOD "3" mirrors PERIOD "2" with P3_YEAR. "0" stores P3_DAYS_0 and
                    ' P3_MONTH_0, and "1" stores P3_NIEME, P3_DAYS_1 and P3_MONTH_1.
                    l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_YEAR',")
                    l_strSQL.Append(l_lngIdCal.ToString())
                    l_strSQL.Append(",")
                    l_strSQL.Append(CLng(p_arrValues.Item("P3_YEAR").ToString()))
                    l_strSQL.Append(")")

                    p_oCmd.CommandText = l_strSQL.ToString()
                    p_oCmd.Execute()

                    l_strSQL.Remove(0, l_strSQL.Length)

                    If String.Compare(p_arrValues.Item("P3_YEAR").ToString(), "0") = 0 Then

                        If Not p_arrValues.Item("P3_DAYS_0") Is Nothing Then

                            l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_DAYS_0',")
                            l_strSQL.Append(l_lngIdCal.ToString())
                            l_strSQL.Append(",")
                            l_strSQL.Append(CLng(p_arrValues.Item("P3_DAYS_0").ToString()))
                            l_strSQL.Append(")")

                            p_oCmd.CommandText = l_strSQL.ToString()
                            p_oCmd.Execute()

                            l_strSQL.Remove(0, l_strSQL.Length)

                        End If

                        If Not p_arrValues.Item("P3_MONTH_0") Is Nothing Then

                            l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_MONTH_0',")
                            l_strSQL.Append(l_lngIdCal.ToString())
                            l_strSQL.Append(",")
                            l_strSQL.Append(CLng(p_arrValues.Item("P3_MONTH_0").ToString()))
                            l_strSQL.Append(")")

                            p_oCmd.CommandText = l_strSQL.ToString()
                            p_oCmd.Execute()

                            l_strSQL.Remove(0, l_strSQL.Length)

                        End If

                    ElseIf String.Compare(p_arrValues.Item("P3_YEAR").ToString(), "1") = 0 Then

                        If Not p_arrValues.Item("P3_NIEME") Is Nothing Then

                            l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_NIEME',")
                            l_strSQL.Append(l_lngIdCal.ToString())
                            l_strSQL.Append(",")
                            l_strSQL.Append(CLng(p_arrValues.Item("P3_NIEME").ToString()))
                            l_strSQL.Append(")")

                            p_oCmd.CommandText = l_strSQL.ToString()
                            p_oCmd.Execute()

                            l_strSQL.Remove(0, l_strSQL.Length)

                        End If

                        If Not p_arrValues.Item("P3_DAYS_1") Is Nothing Then

                            l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_DAYS_1',")
                            l_strSQL.Append(l_lngIdCal.ToString())
                            l_strSQL.Append(",")
                            l_strSQL.Append(CLng(p_arrValues.Item("P3_DAYS_1").ToString()))
                            l_strSQL.Append(")")

                            p_oCmd.CommandText = l_strSQL.ToString()
                            p_oCmd.Execute()

                            l_strSQL.Remove(0, l_strSQL.Length)

                        End If
                        If Not p_arrValues.Item("P3_MONTH_1") Is Nothing Then

                            l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_MONTH_1',")
                            l_strSQL.Append(l_lngIdCal.ToString())
                            l_strSQL.Append(",")
                            l_strSQL.Append(CLng(p_arrValues.Item("P3_MONTH_1").ToString()))
                            l_strSQL.Append(")")

                            p_oCmd.CommandText = l_strSQL.ToString()
                            p_oCmd.Execute()

                            l_strSQL.Remove(0, l_strSQL.Length)

                        End If

                    End If

                End If

            End If


            'END DATA
            If Not p_arrValues.Item("END") Is Nothing Then

                ' END is stored for every period, including PERIOD values outside "0" to "3",
                ' which store no period options at all.
                l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('END',")
                l_strSQL.Append(l_lngIdCal.ToString())
                l_strSQL.Append(",")
                l_strSQL.Append(CLng(p_arrValues.Item("END").ToString()))
                l_strSQL.Append(")")

                p_oCmd.CommandText = l_strSQL.ToString()
                p_oCmd.Execute()

                l_strSQL.Remove(0, l_strSQL.Length)

                ' Only END "1" with an ENDDATE present adds the end date; other END values store
                ' only END.
                If String.Compare(p_arrValues.Item("END").ToString(), "1") = 0 Then
                    If Not p_arrValues.Item("ENDDATE") Is Nothing Then

                        l_arrDate = p_arrValues.Item("ENDDATE").ToString().Split("/"c)
                        ' ENDDATE gets the same digit check and day and month ordering as
                        ' STARTDATE, and is stored as TDATETIME at midnight.
                        If Not l_arrDate.All(Function(l_strPart) l_strPart.All(AddressOf Char.IsDigit)) Then Throw New FormatException("ENDDATE")

                        l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TDATETIME) VALUES ('ENDDATE',")
                        l_strSQL.Append(l_lngIdCal.ToString())
                        l_strSQL.Append(",")
                        l_strSQL.Append("{ts '")
                        l_strSQL.Append(l_arrDate(2))
                        l_strSQL.Append("-")
                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                            If l_arrDate(0).Length = 1 Then l_strSQL.Append("0")
                            l_strSQL.Append(l_arrDate(0))
                            l_strSQL.Append("-")
                            If l_arrDate(1).Length = 1 Then l_strSQL.Append("0")
                            l_strSQL.Append(l_arrDate(1))
                        Else
                            If l_arrDate(1).Length = 1 Then l_strSQL.Append("0")
                            l_strSQL.Append(l_arrDate(1))
                            l_strSQL.Append("-")
                            If l_arrDate(0).Length = 1 Then l_strSQL.Append("0")
                            l_strSQL.Append(l_arrDate(0))
                        End If
                        l_strSQL.Append(" 00:00:00'})")

                        p_oCmd.CommandText = l_strSQL.ToString()
                        p_oCmd.Execute()

                        l_strSQL.Remove(0, l_strSQL.Length)

                    End If
                End If


            End If

            l_strSQL = Nothing

        Catch ex As Exception
            l_strSQL = Nothing
            l_dtCurrentDate = Nothing
            l_oRandom = Nothing
            ' The first failure to reach one of these handlers while WriteStackTrace is False adds
            ' its stack trace inside an XML comment and sets the flag. Later handlers pass on only
            ' their message with their own code.
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[10009]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[10009]" & ex.Message)
            End If

        End Try

    End Sub


    '******************************************************************************************
    '* Purpose: Create data task of AP
    '******************************************************************************************
    Private Sub m_insertPurge(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)

        ' Replaces the task's settings in AP_TASK_DATA, one row per item keyed by DATANAME.
        ' DATATYPE text "20" stores the mandat items, "0" the benef items, and any other value
        ' IDBKLST plus the trn items. Each value goes into TSHORT through CLng, except IDBKLST,
        ' which is stored as text.
        Dim p_strSQL As StringBuilder = New StringBuilder("", 4096)

        Try

            ' Deleting first lets m_ModTask rerun this for an existing task without keeping rows
            ' of an earlier DATATYPE.
            p_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
            p_strSQL.Append(p_lngIdTask.ToString())

            'Set the command text with the SQL statement.
            p_oCmd.CommandText = p_strSQL.ToString()
            'Call the Execute method.
            p_oCmd.Execute()

            p_strSQL.Remove(0, p_strSQL.Length)

            ' A DATATYPE outside these values, such as "1", falls to the last branch.
            If String.Compare(p_arrValues.Item("DATATYPE").ToString(), "20") = 0 Then


                'TYPE
                If Not p_arrValues.Item("mandattype") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('mandattype',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    ' Each value goes through CLng, so non-numeric text aborts the whole purge
                    ' change through the catch path.
                    p_strSQL.Append(CLng(p_arrValues.Item("mandattype").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

                'SOURCE
                If Not p_arrValues.Item("mandatsrc") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('mandatsrc',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("mandatsrc").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If


                'act rapp done
                If Not p_arrValues.Item("mandatinactnum") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('mandatinactnum',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("mandatinactnum").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

                If Not p_arrValues.Item("mandatinactsel") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('mandatinactsel',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("mandatinactsel").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

            ElseIf String.Compare(p_arrValues.Item("DATATYPE").ToString(), "0") = 0 Then

                '	BENEF TYPE
                If Not p_arrValues.Item("beneftype") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('beneftype',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("beneftype").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

                'BENEF SOURCE
                If Not p_arrValues.Item("benefsrc") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('benefsrc',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("benefsrc").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If


                'act traite
                If Not p_arrValues.Item("benefinactnum") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('benefinactnum',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("benefinactnum").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

                If Not p_arrValues.Item("benefinactsel") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('benefinactsel',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("benefinactsel").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

            Else

                'VIRT TYPE
                If Not p_arrValues.Item("IDBKLST") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("IDBKLST").ToString) Then

                    ' IDBKLST is stored in TVARCHAR with its quotes doubled and an N prefix. It is
                    ' skipped when absent or empty, while the TSHORT items below are skipped only
                    ' when absent.
                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('IDBKLST',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",N'")
                    p_strSQL.Append(p_arrValues.Item("IDBKLST").ToString.Replace("'", "''"))
                    p_strSQL.Append("')")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

                If Not p_arrValues.Item("trnsrc") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('trnsrc',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("trnsrc").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

                'creation
                If Not p_arrValues.Item("trncreanum") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('trncreanum',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("trncreanum").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

                If Not p_arrValues.Item("trncreasel") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('trncreasel',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("trncreasel").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

                'STATUTS
                If Not p_arrValues.Item("trnstatus") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('trnstatus',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("trnstatus").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If
                If Not p_arrValues.Item("trnstatusgennum") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('trnstatusgennum',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("trnstatusgennum").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If

                If Not p_arrValues.Item("trnstatusgensel") Is Nothing Then

                    p_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('trnstatusgensel',")
                    p_strSQL.Append(p_lngIdTask.ToString())
                    p_strSQL.Append(",")
                    p_strSQL.Append(CLng(p_arrValues.Item("trnstatusgensel").ToString()))
                    p_strSQL.Append(")")

                    p_oCmd.CommandText = p_strSQL.ToString()
                    p_oCmd.Execute()

                    p_strSQL.Remove(0, p_strSQL.Length)

                End If


            End If

            p_strSQL = Nothing

        Catch ex As Exception
            p_strSQL = Nothing
            ' Same one-time stack trace rule as m_insertStartTask, with code 10010.
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[10010]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[10010]" & ex.Message)
            End If

        End Try

    End Sub

    '******************************************************************************************
    '* Purpose: voir une tache
    '******************************************************************************************
    Private Sub m_ViewModTask(ByRef p_oCmd As ADODB.Command, ByVal p_strXml As StringBuilder, ByVal p_strIdAp As String, ByVal p_strIdTask As String)


        ' Appends the task label, settings and schedule as XML elements named after the stored
        ' DATANAME values in lower case, so a stored P1_LUN comes back as <p1_lun>. p_strXml is
        ' passed ByVal, but it is a StringBuilder reference, so every append reaches the caller's
        ' builder.
        Dim l_strSQL As StringBuilder = New StringBuilder("", 1024)
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_lngIdCal As Long = 0L

        Try

            ' Both ids are appended as text. m_ViewModPurge supplies the IDTASK it read from the
            ' database.
            l_strSQL.Append("SELECT LABEL FROM AP_TASK WHERE IDTASK = ")
            l_strSQL.Append(p_strIdTask)
            l_strSQL.Append(" AND IDAP = ")
            l_strSQL.Append(p_strIdAp)

            p_oCmd.CommandText = l_strSQL.ToString()
            l_strSQL.Remove(0, l_strSQL.Length)

            l_oRs = p_oCmd.Execute()

            ' Without a label row, no <tasklabel> is appended and the method continues.
            If Not l_oRs.EOF Then
                p_strXml.Append("<tasklabel><![CDATA[" & l_oRs.Fields("LABEL").Value.ToString() & "]]></tasklabel>")
            End If

            l_oRs.Close()
            l_oRs = Nothing


            l_strSQL.Append("SELECT * FROM AP_TASK_DATA WHERE IDTASK =")
            l_strSQL.Append(p_strIdTask)

            p_oCmd.CommandText = l_strSQL.ToString()
            l_strSQL.Remove(0, l_strSQL.Length)

            l_oRs = p_oCmd.Execute()

            'Parcours du Curseur sur la liste des champs
            While Not l_oRs.EOF

                '------------------- INTEGER ---------------------------
                If Not String.IsNullOrEmpty(l_oRs.Fields("TINTEGER").Value.ToString()) Then
                    ' Each typed column is checked separately. NULL columns give DBNull, whose
                    ' ToString is empty, so a row written by m_insertPurge produces one element
                    ' from its one filled column.
                    p_strXml.Append("<" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">" & l_oRs.Fields("TINTEGER").Value.ToString() & "</" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">")
                End If

                '------------------- SHORT ---------------------------
                If Not String.IsNullOrEmpty(l_oRs.Fields("TSHORT").Value.ToString()) Then
                    p_strXml.Append("<" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">" & l_oRs.Fields("TSHORT").Value.ToString() & "</" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">")
                End If

                '------------------- DATETIME ---------------------------
                If Not String.IsNullOrEmpty(l_oRs.Fields("TDATETIME").Value.ToString()) Then

                    p_strXml.Append("<" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">")
                    ' Dates come out in the same locale order that m_insertStartTask accepts and
                    ' m_ViewAddPurge writes.
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                        p_strXml.Append(CDate(l_oRs.Fields("TDATETIME").Value).ToString("MM/dd/yyyy"))
                    Else
                        p_strXml.Append(CDate(l_oRs.Fields("TDATETIME").Value).ToString("dd/MM/yyyy"))
                    End If
                    p_strXml.Append("</" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">")
                End If

                '------------------- VARCHAR ---------------------------
                If Not String.IsNullOrEmpty(l_oRs.Fields("TVARCHAR").Value.ToString()) Then
                    ' Text values such as IDBKLST are wrapped in CDATA, while numeric values are
                    ' not.
                    p_strXml.Append("<" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & "><![CDATA[" & l_oRs.Fields("TVARCHAR").Value.ToString() & "]]></" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">")
                End If

                '------------------- FLOAT ---------------------------
                If Not String.IsNullOrEmpty(l_oRs.Fields("TFLOAT").Value.ToString()) Then
                    p_strXml.Append("<" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">" & l_oRs.Fields("TFLOAT").Value.ToString() & "</" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">")
                End If

                l_oRs.MoveNext()
                'FIN DU A LA BOUCLE
            End While

            l_oRs.Close()
            l_oRs = Nothing

            '-------------  HISTORIQUE -----------------------------------

            l_strSQL.Append("SELECT * FROM AP_TASK_CAL WHERE IDTASK =")
            l_strSQL.Append(p_strIdTask)

            p_oCmd.CommandText = l_strSQL.ToString()
            l_strSQL.Remove(0, l_strSQL.Length)

            l_oRs = p_oCmd.Execute()

            ' Only the first calendar row is read. m_insertStartTask deletes before inserting, so
            ' a task it wrote has one.
            If Not l_oRs.EOF Then

                ' IDCAL is kept even when STARTDAYHOUR is empty, so the period options are still
                ' read below. A value of 0 means no calendar row was found.
                l_lngIdCal = l_oRs.Fields("IDCAL").Value
                'STARTDAYHOUR
                If Not String.IsNullOrEmpty(l_oRs.Fields("STARTDAYHOUR").Value.ToString()) Then
                    ' STARTDAYHOUR yields both <starthour> as HH:mm and <startdate> in the locale
                    ' order, the same two parts m_insertStartTask joined on write.
                    p_strXml.Append("<starthour>" & CDate(l_oRs.Fields("STARTDAYHOUR").Value).ToString("HH:mm") & "</starthour>")
                    p_strXml.Append("<startdate>")
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                        p_strXml.Append(CDate(l_oRs.Fields("STARTDAYHOUR").Value).ToString("MM/dd/yyyy"))
                    Else
                        p_strXml.Append(CDate(l_oRs.Fields("STARTDAYHOUR").Value).ToString("dd/MM/yyyy"))
                    End If

                    p_strXml.Append("</startdate>")
                    'Période d'exécution
                    p_strXml.Append("<period>")
                    ' CALTYPE holds the CLng of PERIOD stored on write.
                    p_strXml.Append(l_oRs.Fields("CALTYPE").Value)
                    p_strXml.Append("</period>")
                End If

            End If

            l_oRs.Close()
            l_oRs = Nothing

            If l_lngIdCal <> 0L Then

                ' AP_TASK_CAL_DATA rows become elements in the same way, but only the TINTEGER,
                ' TSHORT and TDATETIME columns are read, which are the ones m_insertStartTask
                ' writes.
                l_strSQL.Append("SELECT * FROM AP_TASK_CAL_DATA WHERE IDCAL = ")
                l_strSQL.Append(l_lngIdCal.ToString())

                p_oCmd.CommandText = l_strSQL.ToString()
                l_strSQL.Remove(0, l_strSQL.Length)

                l_oRs = p_oCmd.Execute()

                'Parcours du Curseur sur la liste des champs
                While Not l_oRs.EOF


                    '------------------- INTEGER ---------------------------
                    If Not String.IsNullOrEmpty(l_oRs.Fields("TINTEGER").Value.ToString()) Then
                        p_strXml.Append("<" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">" & l_oRs.Fields("TINTEGER").Value.ToString() & "</" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">")
                    End If

                    '------------------- SHORT ---------------------------
                    If Not String.IsNullOrEmpty(l_oRs.Fields("TSHORT").Value.ToString()) Then
                        p_strXml.Append("<" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">" & l_oRs.Fields("TSHORT").Value.ToString() & "</" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">")
                    End If

                    '------------------- DATETIME ---------------------------
                    If Not String.IsNullOrEmpty(l_oRs.Fields("TDATETIME").Value.ToString()) Then

                        p_strXml.Append("<" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">")
                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                            p_strXml.Append(CDate(l_oRs.Fields("TDATETIME").Value).ToString("MM/dd/yyyy"))
                        Else
                            p_strXml.Append(CDate(l_oRs.Fields("TDATETIME").Value).ToString("dd/MM/yyyy"))
                        End If
                        p_strXml.Append("</" & l_oRs.Fields("DATANAME").Value.ToString().ToLower() & ">")
                    End If

                    l_oRs.MoveNext()
                    'FIN DU A LA BOUCLE
                End While

                l_oRs.Close()
                l_oRs = Nothing

            End If

            l_strSQL = Nothing

        Catch ex As Exception
            If IsNothing(l_oRs) = False Then l_oRs = Nothing
            l_strSQL = Nothing
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[10011]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[10011]" & ex.Message)
            End If
        End Try

    End Sub

    '******************************************************************************************
    '* Purpose: modifier une tache
    '******************************************************************************************
    Private Function m_ModTask(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command) As Boolean

        ' Rewrites the settings and schedule of an existing purge's task through the caller's
        ' command. The function value starts True and turns False only after the work completes,
        ' which ImplModPurge takes as its signal to commit.
        Dim l_strSQL As StringBuilder = New StringBuilder("", 4096)
        Dim l_oRs As ADODB.Recordset = Nothing

        m_ModTask = True

        Try


            ' The task is looked up by IDAP alone. ImplModPurge has already confirmed that this
            ' IDAP belongs to the current entity.
            l_strSQL.Append("SELECT IDTASK FROM AP_TASK WHERE IDAP = ")
            l_strSQL.Append(CLng(p_arrValues.Item("IDAP").ToString()))

            'Set the command text with the SQL statement.
            p_oCmd.CommandText = l_strSQL.ToString()
            'Call the Execute method.
            l_oRs = p_oCmd.Execute()

            ' Without a task row nothing is rewritten, yet the method still returns False and the
            ' AP changes are committed. Only the first task row is used.
            If Not l_oRs.EOF Then
                '--------- Incremental purge
                m_insertPurge(p_arrValues, p_oCmd, l_oRs.Fields("IDTASK").Value)
                '---------- Date de démarage
                m_insertStartTask(p_arrValues, p_oCmd, l_oRs.Fields("IDTASK").Value)
            End If

            l_oRs.Close()
            l_oRs = Nothing

            l_strSQL = Nothing
            m_ModTask = False

        Catch ex As Exception
            l_strSQL = Nothing
            If IsNothing(l_oRs) = False Then l_oRs = Nothing
            ' Same one-time stack trace rule as the other helpers, with code 10012.
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[10012]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[10012]" & ex.Message)
            End If

        End Try

    End Function

End Class
