Imports System.Text
Imports ADODB

''' <summary>
''' R-transactions: incidents signalled on the entity's transfers (INCIDENT) and their set-up, the
''' incident types (TYPE_INC, one bank reason code each), the withdrawal rules (REG_RETRAIT: open
''' incidents of a type are withdrawn a number of days after they were signalled) and the
''' distribution rules (REGLE_REP: incidents of a type go to a user). An incident is open
''' (STATUS 0), withdrawn (1) or cancelled (2). Every statement is limited to Entity_Name.
''' </summary>
Public Class ImplRTRANSACTIONS
    Inherits BASE

    ''' <summary>
    ''' Opens a client-cursor connection to Dsn_Fi and prepares it with InitConnection. The caller
    ''' owns the connection and frees it through FreeDbContext.
    ''' </summary>
    Private Function m_OpenConnection() As ADODB.Connection
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
        l_oCnx.Open(Dsn_Fi)
        InitConnection(l_oCnx)
        Return l_oCnx
    End Function

    ''' <summary>The text of p_oValues(p_strKey), "" when the key is missing.</summary>
    Private Function m_Value(ByVal p_oValues As REQUESTDATA, ByVal p_strKey As String) As String
        ' Values are trimmed, so a value of blanks counts as empty for the required-field checks.
        If p_oValues.Item(p_strKey) Is Nothing Then Return ""
        Return p_oValues.Item(p_strKey).ToString().Trim()
    End Function

    ''' <summary>The ids of a comma-separated list; an empty list or an id that is not a number is refused.</summary>
    Private Function m_IdList(ByVal p_strIds As String) As ArrayList
        Dim l_arrIds As New ArrayList
        For Each l_strId As String In p_strIds.Split(","c)
            ' Blank entries are skipped and each id must parse as a Long: "12, ,15," gives 12 and
            ' 15, while "12,abc" throws a FormatException. Duplicates are kept, so an id listed
            ' twice is processed twice.
            If l_strId.Trim().Length > 0 Then l_arrIds.Add(Long.Parse(l_strId.Trim()))
        Next
        ' A list with no id at all, including an empty string, is refused.
        If l_arrIds.Count = 0 Then RaiseComException("IDS_RTRN_NO_ID")
        Return l_arrIds
    End Function

    ''' <summary>
    ''' Shared error reporting for the public methods. The code prefix tells which method failed.
    ''' Only the first error while WriteStackTrace is False gets the stack trace appended as an XML
    ''' comment.
    ''' </summary>
    Private Sub m_Raise(ByVal p_strCode As String, ByVal p_ex As Exception)
        If Not WriteStackTrace Then
            WriteStackTrace = True
            RaiseComException(p_strCode & p_ex.Message & "<!--" & p_ex.StackTrace & "-->")
        Else
            RaiseComException(p_strCode & p_ex.Message)
        End If
    End Sub

    ''' <summary>The selection echoed back to the lists, as the other lists do.</summary>
    Private Sub m_AppendSelection(ByRef p_strXml As StringBuilder, ByVal p_strNbRef As String, ByVal p_strNbRefRmv As String, ByVal p_NbRefAll As String)
        p_strXml.Append("<values>")
        p_strXml.Append("<nb_ref><![CDATA[" & p_strNbRef & "]]></nb_ref>")
        p_strXml.Append("<nb_ref_rmv><![CDATA[" & p_strNbRefRmv & "]]></nb_ref_rmv>")
        ' Only the third value is allowed to be Nothing here, and it is also the only one trimmed.
        p_strXml.Append("<nb_ref_all><![CDATA[" & If(p_NbRefAll, "").Trim() & "]]></nb_ref_all>")
        p_strXml.Append("</values>")
    End Sub

    ''' <summary>The entity's incident types, for the rule forms.</summary>
    Private Sub m_AppendLstTypeInc(ByRef p_strXml As StringBuilder, ByRef p_oCnx As ADODB.Connection)
        ' Runs on the caller's connection. Only the recordset is closed here; the connection stays
        ' open for the caller.
        Dim l_oCmd As ADODB.Command = m_NewCmd(p_oCnx, "SELECT IDTYPEINC,CODE,LIBELLE FROM TYPE_INC WHERE VPNAME = ? ORDER BY CODE", Entity_Name)
        Dim l_oRs As ADODB.Recordset = l_oCmd.Execute()
        p_strXml.Append("<lsttypeinc>")
        While Not l_oRs.EOF
            p_strXml.Append("<row>")
            p_strXml.Append("<id>" & l_oRs.Fields("IDTYPEINC").Value.ToString() & "</id>")
            p_strXml.Append("<code><![CDATA[" & l_oRs.Fields("CODE").Value.ToString() & "]]></code>")
            p_strXml.Append("<label><![CDATA[" & l_oRs.Fields("LIBELLE").Value.ToString() & "]]></label>")
            p_strXml.Append("</row>")
            l_oRs.MoveNext()
        End While
        p_strXml.Append("</lsttypeinc>")
        l_oRs.Close()
    End Sub

    ''' <summary>Refuses an incident type that is not one of the entity's.</summary>
    Private Sub m_CheckTypeInc(ByRef p_oCnx As ADODB.Connection, ByVal p_lngIdTypeInc As Long)
        Dim l_oCmd As ADODB.Command = m_NewCmd(p_oCnx, "SELECT COUNT(*) AS NB FROM TYPE_INC WHERE IDTYPEINC = ? AND VPNAME = ?", p_lngIdTypeInc, Entity_Name)
        ' The count is read straight from the recordset returned by Execute. A type id of another
        ' entity counts 0 and is refused, so a rule can only point at the entity's own types.
        If CLng(l_oCmd.Execute().Fields("NB").Value) = 0 Then RaiseComException("IDS_RTRN_UNKNOWN_TYPE")
    End Sub

    ''' <summary>
    ''' The view of one row: &lt;cmd&gt;, then for "MOD" the values of the row p_strSQL selects with
    ''' p_lngId (refused with IDS_RTRN_NOT_FOUND when the entity has none), one element per column
    ''' named by p_arrTags (CDATA when starting with "!").
    ''' </summary>
    Private Function m_View(ByVal p_strCmd As String, ByVal p_oValues As REQUESTDATA, ByVal p_strIdKey As String, _
                            ByVal p_strSQL As String, ByVal p_arrTags() As String, ByVal p_blnLstTypeInc As Boolean) As String
        Dim l_strXml As New StringBuilder("", 1024)
        Dim l_oCnx As ADODB.Connection = Nothing
        Dim l_oCmd As ADODB.Command = Nothing
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_strTag As String
        Dim j As Integer

        ' The connection is opened before the Try, so when opening fails there is nothing to free
        ' and the exception goes straight to the caller.
        l_oCnx = m_OpenConnection()
        Try
            l_strXml.Append("<cmd>" & p_strCmd & "</cmd>")
            l_strXml.Append("<values>")
            ' The comparison is case-sensitive. Only "MOD" loads a row; any other command, such as
            ' "ADD", gives empty <values>.
            If String.Compare(p_strCmd, "MOD") = 0 Then
                ' p_strSQL must take the id in its first placeholder and Entity_Name in its
                ' second.
                l_oCmd = m_NewCmd(l_oCnx, p_strSQL, Long.Parse(m_Value(p_oValues, p_strIdKey)), Entity_Name)
                l_oRs = l_oCmd.Execute()
                If l_oRs.EOF Then RaiseComException("IDS_RTRN_NOT_FOUND")
                ' Fields are read by position, so p_arrTags must list its tags in the same order
                ' as the SELECT's columns.
                For j = 0 To p_arrTags.Length - 1
                    l_strTag = p_arrTags(j)
                    If l_strTag.StartsWith("!") Then
                        l_strTag = l_strTag.Substring(1)
                        l_strXml.Append("<" & l_strTag & "><![CDATA[" & l_oRs.Fields(j).Value.ToString() & "]]></" & l_strTag & ">")
                    Else
                        l_strXml.Append("<" & l_strTag & ">" & l_oRs.Fields(j).Value.ToString() & "</" & l_strTag & ">")
                    End If
                Next
            End If
            l_strXml.Append("</values>")
            ' The type list follows </values> for both commands, so an empty form can still offer
            ' the types.
            If p_blnLstTypeInc Then m_AppendLstTypeInc(l_strXml, l_oCnx)
            Return l_strXml.ToString()
        Finally
            ' The context is freed on success and failure alike. The public caller catches the
            ' error and raises it with its own code.
            FreeDbContext(l_oRs, l_oCmd, l_oCnx)
        End Try
    End Function

    ''' <summary>Runs one statement with its values and returns the number of rows it changed.</summary>
    Private Function m_Execute(ByRef p_oCnx As ADODB.Connection, ByVal p_strSQL As String, ByVal ParamArray p_arrValues() As Object) As Integer
        Dim l_oNbLine As Object = Nothing
        ' adExecuteNoRecords skips building a recordset, while the first argument still receives
        ' the count of affected rows.
        m_NewCmd(p_oCnx, p_strSQL, p_arrValues).Execute(l_oNbLine, , ExecuteOptionEnum.adExecuteNoRecords)
        Return CInt(l_oNbLine)
    End Function

    ''' <summary>Runs one statement with its values on a connection of its own.</summary>
    Private Function m_ExecuteAlone(ByVal p_strSQL As String, ByVal ParamArray p_arrValues() As Object) As Integer
        ' No transaction is begun here, so the statement stands on its own. The connection is
        ' freed even when the statement fails.
        Dim l_oCnx As ADODB.Connection = m_OpenConnection()
        Try
            Return m_Execute(l_oCnx, p_strSQL, p_arrValues)
        Finally
            FreeDbContext(Nothing, Nothing, l_oCnx)
        End Try
    End Function

#Region "Incident types"
    Public Function ImplListTypeInc(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
        Dim l_strXml As New StringBuilder("", 4096)
        ' Stays Nothing when opening fails, and that is the value FreeDbContext then gets in the
        ' Catch.
        Dim l_oCnx As ADODB.Connection = Nothing
        ImplListTypeInc = ""
        Try
            l_oCnx = m_OpenConnection()
            ' The count and page queries each take Entity_Name once. The three tags follow the
            ' three selected columns.
            m_PagedList(l_strXml, l_oCnx, p_strCurrentPage, p_strPageSize, _
                        "SELECT COUNT(*) AS NUMELMNT FROM TYPE_INC WHERE VPNAME = ?", _
                        "SELECT IDTYPEINC,CODE,LIBELLE FROM TYPE_INC WHERE VPNAME = ? ORDER BY CODE", _
                        "lsttypeinc", New String() {"id", "!code", "!label"}, Entity_Name)
            FreeDbContext(Nothing, Nothing, l_oCnx)
            ImplListTypeInc = l_strXml.ToString()
        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx)
            m_Raise("[23000]", ex)
        End Try
    End Function

    ''' <summary>"ADD" gives an empty form; "MOD" the type p_oValues("IDTYPEINC").</summary>
    Public Function ImplViewTypeInc(ByVal p_strCmd As String, ByVal p_oValues As REQUESTDATA) As String
        ImplViewTypeInc = ""
        Try
            ImplViewTypeInc = m_View(p_strCmd, p_oValues, "IDTYPEINC", _
                                     "SELECT IDTYPEINC,CODE,LIBELLE FROM TYPE_INC WHERE IDTYPEINC = ? AND VPNAME = ?", _
                                     New String() {"id", "!code", "!label"}, False)
        Catch ex As Exception
            m_Raise("[23001]", ex)
        End Try
    End Function

    ''' <summary>Creates the type p_oValues("CODE") labelled p_oValues("LABEL"); the code is required.</summary>
    Public Sub ImplCreaTypeInc(ByVal p_oValues As REQUESTDATA)
        Dim l_oRandom As Random = New Random()
        Try
            ' The code is what ImplRunTypageInc matches against incident codes. It is required but
            ' not checked for uniqueness, so two types may share a code.
            If m_Value(p_oValues, "CODE").Length = 0 Then RaiseComException("IDS_RTRN_CODE_EMPTY")
            m_ExecuteAlone("INSERT INTO TYPE_INC (VPNAME,CODE,LIBELLE,RECDATE,RANDOM) VALUES (?,?,?,{fn now()},?)", _
                           Entity_Name, m_Value(p_oValues, "CODE"), m_Value(p_oValues, "LABEL"), CLng(l_oRandom.Next()))
        Catch ex As Exception
            m_Raise("[23002]", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one type by id, limited to the entity. Rules and incidents that point at the type
    ''' are not touched. The rule lists use outer joins, so such rules still appear, with no code.
    ''' </summary>
    Public Sub ImplDelTypeIncUnit(ByVal p_oValues As REQUESTDATA)
        Try
            m_ExecuteAlone("DELETE FROM TYPE_INC WHERE IDTYPEINC = ? AND VPNAME = ?", Long.Parse(m_Value(p_oValues, "IDTYPEINC")), Entity_Name)
        Catch ex As Exception
            m_Raise("[23003]", ex)
        End Try
    End Sub

    ''' <summary>Changes code and label of the type p_oValues("IDTYPEINC"); True when the entity has it.</summary>
    Public Function ImplModTypeInc(ByVal p_oValues As REQUESTDATA) As Boolean
        ImplModTypeInc = False
        Try
            If m_Value(p_oValues, "CODE").Length = 0 Then RaiseComException("IDS_RTRN_CODE_EMPTY")
            ' The result comes from the update's affected-row count: it is False when the id is
            ' unknown or belongs to another entity.
            ImplModTypeInc = m_ExecuteAlone("UPDATE TYPE_INC SET CODE = ?, LIBELLE = ? WHERE IDTYPEINC = ? AND VPNAME = ?", _
                                            m_Value(p_oValues, "CODE"), m_Value(p_oValues, "LABEL"), _
                                            Long.Parse(m_Value(p_oValues, "IDTYPEINC")), Entity_Name) > 0
        Catch ex As Exception
            m_Raise("[23004]", ex)
        End Try
    End Function
#End Region

#Region "Withdrawal rules"
    ''' <summary>
    ''' Paged list of the withdrawal rules, with the code of each rule's type. The five tags follow
    ''' the five selected columns.
    ''' </summary>
    Public Function ImplListRegRetrait(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
        Dim l_strXml As New StringBuilder("", 4096)
        Dim l_oCnx As ADODB.Connection = Nothing
        ImplListRegRetrait = ""
        Try
            l_oCnx = m_OpenConnection()
            ' The left outer join keeps rules whose type has been deleted.
            m_PagedList(l_strXml, l_oCnx, p_strCurrentPage, p_strPageSize, _
                        "SELECT COUNT(*) AS NUMELMNT FROM REG_RETRAIT WHERE VPNAME = ?", _
                        "SELECT REG_RETRAIT.IDREGRET,REG_RETRAIT.LIBELLE,REG_RETRAIT.IDTYPEINC,TYPE_INC.CODE,REG_RETRAIT.NB_JOURS FROM REG_RETRAIT" & _
                        " LEFT OUTER JOIN TYPE_INC ON TYPE_INC.IDTYPEINC = REG_RETRAIT.IDTYPEINC WHERE REG_RETRAIT.VPNAME = ? ORDER BY REG_RETRAIT.IDREGRET", _
                        "lstregretrait", New String() {"id", "!label", "idtypeinc", "!code", "nbdays"}, Entity_Name)
            FreeDbContext(Nothing, Nothing, l_oCnx)
            ImplListRegRetrait = l_strXml.ToString()
        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx)
            m_Raise("[23005]", ex)
        End Try
    End Function

    ''' <summary>"ADD" gives an empty form; "MOD" the rule p_oValues("IDREGRET"). Both list the types.</summary>
    Public Function ImplViewRegRetrait(ByVal p_strCmd As String, ByVal p_oValues As REQUESTDATA) As String
        ImplViewRegRetrait = ""
        Try
            ImplViewRegRetrait = m_View(p_strCmd, p_oValues, "IDREGRET", _
                                        "SELECT IDREGRET,LIBELLE,IDTYPEINC,NB_JOURS FROM REG_RETRAIT WHERE IDREGRET = ? AND VPNAME = ?", _
                                        New String() {"id", "!label", "idtypeinc", "nbdays"}, True)
        Catch ex As Exception
            m_Raise("[23006]", ex)
        End Try
    End Function

    ''' <summary>
    ''' Creates the rule "withdraw the open incidents of type p_oValues("IDTYPEINC") p_oValues("NB_JOURS")
    ''' days after they were signalled", labelled p_oValues("LABEL").
    ''' </summary>
    Public Sub ImplCreaRegRetrait(ByVal p_oValues As REQUESTDATA)
        Dim l_oCnx As ADODB.Connection = Nothing
        Dim l_oRandom As Random = New Random()
        Dim l_lngIdType As Long
        Try
            ' The type id and the number of days are parsed before any connection opens, so a
            ' value that is not a number is refused without touching the database. NB_JOURS
            ' accepts any Long; with 0, the incidents are withdrawn at the next automatic run.
            l_lngIdType = Long.Parse(m_Value(p_oValues, "IDTYPEINC"))
            l_oCnx = m_OpenConnection()
            ' The type check and the insert run on the same connection, but outside any
            ' transaction.
            m_CheckTypeInc(l_oCnx, l_lngIdType)
            m_Execute(l_oCnx, "INSERT INTO REG_RETRAIT (VPNAME,LIBELLE,IDTYPEINC,NB_JOURS,RECDATE,RANDOM) VALUES (?,?,?,?,{fn now()},?)", _
                      Entity_Name, m_Value(p_oValues, "LABEL"), l_lngIdType, Long.Parse(m_Value(p_oValues, "NB_JOURS")), CLng(l_oRandom.Next()))
            FreeDbContext(Nothing, Nothing, l_oCnx)
        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx)
            m_Raise("[23007]", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one withdrawal rule by id, limited to the entity. An id of another entity matches no
    ''' row, and since no count is returned, nothing signals it.
    ''' </summary>
    Public Sub ImplDelRegRetraitUnit(ByVal p_oValues As REQUESTDATA)
        Try
            m_ExecuteAlone("DELETE FROM REG_RETRAIT WHERE IDREGRET = ? AND VPNAME = ?", Long.Parse(m_Value(p_oValues, "IDREGRET")), Entity_Name)
        Catch ex As Exception
            m_Raise("[23008]", ex)
        End Try
    End Sub
#End Region

#Region "Distribution rules"
    ''' <summary>
    ''' Paged list of the distribution rules, with the code of each rule's type. The five tags
    ''' follow the five selected columns.
    ''' </summary>
    Public Function ImplListRegleRep(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
        Dim l_strXml As New StringBuilder("", 4096)
        Dim l_oCnx As ADODB.Connection = Nothing
        ImplListRegleRep = ""
        Try
            l_oCnx = m_OpenConnection()
            m_PagedList(l_strXml, l_oCnx, p_strCurrentPage, p_strPageSize, _
                        "SELECT COUNT(*) AS NUMELMNT FROM REGLE_REP WHERE VPNAME = ?", _
                        "SELECT REGLE_REP.IDREGREP,REGLE_REP.LIBELLE,REGLE_REP.IDTYPEINC,TYPE_INC.CODE,REGLE_REP.VUNAME FROM REGLE_REP" & _
                        " LEFT OUTER JOIN TYPE_INC ON TYPE_INC.IDTYPEINC = REGLE_REP.IDTYPEINC WHERE REGLE_REP.VPNAME = ? ORDER BY REGLE_REP.IDREGREP", _
                        "lstreglerep", New String() {"id", "!label", "idtypeinc", "!code", "vuname"}, Entity_Name)
            FreeDbContext(Nothing, Nothing, l_oCnx)
            ImplListRegleRep = l_strXml.ToString()
        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx)
            m_Raise("[23009]", ex)
        End Try
    End Function

    ''' <summary>"ADD" gives an empty form; "MOD" the rule p_oValues("IDREGREP"). Both list the types.</summary>
    Public Function ImplViewRegleRep(ByVal p_strCmd As String, ByVal p_oValues As REQUESTDATA) As String
        ImplViewRegleRep = ""
        Try
            ImplViewRegleRep = m_View(p_strCmd, p_oValues, "IDREGREP", _
                                      "SELECT IDREGREP,LIBELLE,IDTYPEINC,VUNAME FROM REGLE_REP WHERE IDREGREP = ? AND VPNAME = ?", _
                                      New String() {"id", "!label", "idtypeinc", "vuname"}, True)
        Catch ex As Exception
            m_Raise("[23010]", ex)
        End Try
    End Function

    ''' <summary>Creates the rule "incidents of type p_oValues("IDTYPEINC") go to user p_oValues("VUNAME")".</summary>
    Public Sub ImplCreaRegleRep(ByVal p_oValues As REQUESTDATA)
        Dim l_oCnx As ADODB.Connection = Nothing
        Dim l_oRandom As Random = New Random()
        Dim l_lngIdType As Long
        Try
            l_lngIdType = Long.Parse(m_Value(p_oValues, "IDTYPEINC"))
            ' The user name is required but not looked up, so any non-blank text is stored.
            If m_Value(p_oValues, "VUNAME").Length = 0 Then RaiseComException("IDS_RTRN_USER_EMPTY")
            l_oCnx = m_OpenConnection()
            m_CheckTypeInc(l_oCnx, l_lngIdType)
            m_Execute(l_oCnx, "INSERT INTO REGLE_REP (VPNAME,LIBELLE,IDTYPEINC,VUNAME,RECDATE,RANDOM) VALUES (?,?,?,?,{fn now()},?)", _
                      Entity_Name, m_Value(p_oValues, "LABEL"), l_lngIdType, m_Value(p_oValues, "VUNAME"), CLng(l_oRandom.Next()))
            FreeDbContext(Nothing, Nothing, l_oCnx)
        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx)
            m_Raise("[23011]", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one distribution rule by id, limited to the entity. An unknown id changes nothing
    ''' and raises nothing.
    ''' </summary>
    Public Sub ImplDelRegleRepUnit(ByVal p_oValues As REQUESTDATA)
        Try
            m_ExecuteAlone("DELETE FROM REGLE_REP WHERE IDREGREP = ? AND VPNAME = ?", Long.Parse(m_Value(p_oValues, "IDREGREP")), Entity_Name)
        Catch ex As Exception
            m_Raise("[23012]", ex)
        End Try
    End Sub
#End Region

#Region "Incident lists"
    ''' <summary>
    ''' The incidents on the entity's transfers of type p_strType, newest first. p_strWhere is the
    ''' caller's " WHERE ..." filter on VIR, INCIDENT and TYPE_INC (empty for none).
    ''' </summary>
    Public Function ImplLstIncTrs(ByVal p_strType As String, ByVal p_strWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, _
                                  ByVal p_strNbRef As String, ByVal p_strNbRefRmv As String, ByVal p_NbRefAll As String) As String
        Dim l_strXml As New StringBuilder("", 4096)
        Dim l_strFrom As New StringBuilder("", 1024)
        Dim l_oCnx As ADODB.Connection = Nothing
        ImplLstIncTrs = ""
        Try
            ' The inner join lists only transfers that have incidents, one row per incident. The
            ' outer join keeps incidents that have no type yet.
            l_strFrom.Append(" FROM VIR INNER JOIN INCIDENT ON INCIDENT.IDTRSVIR = VIR.IDTRSVIR")
            l_strFrom.Append(" LEFT OUTER JOIN TYPE_INC ON TYPE_INC.IDTYPEINC = INCIDENT.IDTYPEINC")
            ' A caller's filter must begin with " WHERE" because the fixed conditions follow with
            ' " AND". With no filter, " WHERE 1 = 1" keeps that AND valid.
            l_strFrom.Append(If(String.IsNullOrEmpty(p_strWhere), " WHERE 1 = 1", p_strWhere))
            ' The three placeholders take, in order, the type, then Entity_Name for VIR, then
            ' Entity_Name again for INCIDENT. This is why Entity_Name is passed twice below.
            l_strFrom.Append(" AND VIR.VIR_TYPE = ? AND VIR.VPNAME = ? AND INCIDENT.VPNAME = ?")

            ' The selection is appended first, so it comes before the list in the returned XML.
            m_AppendSelection(l_strXml, p_strNbRef, p_strNbRefRmv, p_NbRefAll)
            l_oCnx = m_OpenConnection()
            ' The count and page queries share the same FROM and WHERE text, so both take the same
            ' three values.
            m_PagedList(l_strXml, l_oCnx, p_strCurrentPage, p_strPageSize, _
                        "SELECT COUNT(*) AS NUMELMNT" & l_strFrom.ToString(), _
                        "SELECT INCIDENT.IDINC,VIR.IDTRSVIR,VIR.IDBATCH,VIR.IDREMISE,VIR.REFERENCE,VIR.OP_DATE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT," & _
                        "INCIDENT.CODE,INCIDENT.CAUSE,TYPE_INC.LIBELLE,INCIDENT.VUNAME_REP,INCIDENT.STATUS,INCIDENT.DATE_INC" & _
                        l_strFrom.ToString() & " ORDER BY INCIDENT.IDINC DESC", _
                        "lstinctrs", New String() {"idinc", "idtrsvir", "idbatch", "idremise", "!ref", "@op_date", "amount", "cur", _
                                                   "!code", "!cause", "!type", "vuname_rep", "status", "@date_inc"}, _
                        Long.Parse(p_strType), Entity_Name, Entity_Name)
            FreeDbContext(Nothing, Nothing, l_oCnx)
            ImplLstIncTrs = l_strXml.ToString()
        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx)
            m_Raise("[23013]", ex)
        Finally
            l_strFrom = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The files (PAYCORRID) holding transfers of type p_strType with incidents: transfers and
    ''' incidents per file. p_strWhereRight is the caller's " WHERE ..." filter on VIR, p_strWhereFile
    ''' an extra " AND ..." condition on PAYCORRID.
    ''' </summary>
    Public Function ImplLstIncFile(ByVal p_strType As String, ByVal p_strWhereRight As String, ByVal p_strWhereFile As String, _
                                   ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, _
                                   ByVal p_strNbRef As String, ByVal p_strNbRefRmv As String, ByVal p_NbRefAll As String) As String
        Dim l_strXml As New StringBuilder("", 4096)
        Dim l_strFrom As New StringBuilder("", 1024)
        Dim l_oCnx As ADODB.Connection = Nothing
        ImplLstIncFile = ""
        Try
            l_strFrom.Append(" FROM PAYCORRID INNER JOIN INCIDENT ON INCIDENT.IDTRSVIR = PAYCORRID.IDTRSVIR")
            ' Only the transfer filter p_strWhereRight goes inside this subquery, which is closed
            ' by the ")" after the fixed conditions.
            l_strFrom.Append(" WHERE PAYCORRID.IDTRSVIR IN (SELECT VIR.IDTRSVIR FROM VIR")
            l_strFrom.Append(If(String.IsNullOrEmpty(p_strWhereRight), " WHERE 1 = 1", p_strWhereRight))
            l_strFrom.Append(" AND VIR.VIR_TYPE = ? AND VIR.VPNAME = ?)")
            ' p_strWhereFile lands outside the subquery, so it must start with " AND" or be empty.
            ' A Nothing filter appends nothing.
            l_strFrom.Append(p_strWhereFile)
            l_strFrom.Append(" AND INCIDENT.VPNAME = ?")

            m_AppendSelection(l_strXml, p_strNbRef, p_strNbRefRmv, p_NbRefAll)
            l_oCnx = m_OpenConnection()
            ' The count wraps the grouped query so that it counts files, not rows. The join gives
            ' one row per transfer-in-file and incident, which is why transfers and incidents are
            ' counted distinct. Example: a file with transfer 10 carrying two incidents, one of
            ' them open, and transfer 11 carrying one open incident gives 3 rows, nbtrs 2, nbinc 3
            ' and nbopen 2.
            m_PagedList(l_strXml, l_oCnx, p_strCurrentPage, p_strPageSize, _
                        "SELECT COUNT(*) AS NUMELMNT FROM (SELECT PAYCORRID.IDFIC" & l_strFrom.ToString() & " GROUP BY PAYCORRID.IDFIC) TABFILE", _
                        "SELECT PAYCORRID.IDFIC,COUNT(DISTINCT PAYCORRID.IDTRSVIR) AS NBTRS,COUNT(DISTINCT INCIDENT.IDINC) AS NBINC," & _
                        "SUM(CASE WHEN INCIDENT.STATUS = 0 THEN 1 ELSE 0 END) AS NBOPEN" & _
                        l_strFrom.ToString() & " GROUP BY PAYCORRID.IDFIC ORDER BY PAYCORRID.IDFIC DESC", _
                        "lstincfile", New String() {"idfic", "nbtrs", "nbinc", "nbopen"}, _
                        Long.Parse(p_strType), Entity_Name, Entity_Name)
            FreeDbContext(Nothing, Nothing, l_oCnx)
            ImplLstIncFile = l_strXml.ToString()
        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx)
            m_Raise("[23014]", ex)
        Finally
            l_strFrom = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The remittances holding transfers of type p_strType with incidents: incidents and open
    ''' incidents per remittance. p_strWhere is the caller's " WHERE ..." filter on VIR, INCIDENT and
    ''' REMISE (empty for none).
    ''' </summary>
    Public Function ImplLstIncRm(ByVal p_strType As String, ByVal p_strWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, _
                                 ByVal p_strNbRef As String, ByVal p_strNbRefRmv As String, ByVal p_NbRefAll As String) As String
        Dim l_strXml As New StringBuilder("", 4096)
        Dim l_strFrom As New StringBuilder("", 1024)
        Dim l_oCnx As ADODB.Connection = Nothing
        ImplLstIncRm = ""
        Try
            l_strFrom.Append(" FROM VIR INNER JOIN INCIDENT ON INCIDENT.IDTRSVIR = VIR.IDTRSVIR")
            ' The outer join keeps transfers whose remittance row is missing. MAX below gives the
            ' label as an aggregate, as the GROUP BY requires.
            l_strFrom.Append(" LEFT OUTER JOIN REMISE ON REMISE.IDREMISE = VIR.IDREMISE")
            l_strFrom.Append(If(String.IsNullOrEmpty(p_strWhere), " WHERE 1 = 1", p_strWhere))
            l_strFrom.Append(" AND VIR.VIR_TYPE = ? AND VIR.VPNAME = ? AND INCIDENT.VPNAME = ?")

            m_AppendSelection(l_strXml, p_strNbRef, p_strNbRefRmv, p_NbRefAll)
            l_oCnx = m_OpenConnection()
            ' Each row is one incident, so COUNT(*) counts incidents and the CASE sum counts the
            ' open ones (STATUS 0). Transfers with no remittance id form one group.
            m_PagedList(l_strXml, l_oCnx, p_strCurrentPage, p_strPageSize, _
                        "SELECT COUNT(*) AS NUMELMNT FROM (SELECT VIR.IDREMISE" & l_strFrom.ToString() & " GROUP BY VIR.IDREMISE) RC", _
                        "SELECT VIR.IDREMISE,MAX(REMISE.LIB_REMISE) AS LIB_REMISE,COUNT(*) AS NBINC," & _
                        "SUM(CASE WHEN INCIDENT.STATUS = 0 THEN 1 ELSE 0 END) AS NBOPEN" & _
                        l_strFrom.ToString() & " GROUP BY VIR.IDREMISE ORDER BY VIR.IDREMISE DESC", _
                        "lstincrm", New String() {"idremise", "!lib_remise", "nbinc", "nbopen"}, _
                        Long.Parse(p_strType), Entity_Name, Entity_Name)
            FreeDbContext(Nothing, Nothing, l_oCnx)
            ImplLstIncRm = l_strXml.ToString()
        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx)
            m_Raise("[23015]", ex)
        Finally
            l_strFrom = Nothing
        End Try
    End Function
#End Region

#Region "Incidents"
    ''' <summary>
    ''' Signals an open incident with the reason code p_oValues("CODE") and the text
    ''' p_oValues("CAUSE") on each transfer of p_oValues("IDTRSVIR") (comma-separated ids). A transfer
    ''' that is not the entity's is refused with IDS_RTRN_UNKNOWN_TRS and nothing is signalled.
    ''' </summary>
    Public Sub ImplSignalInc(ByVal p_oValues As REQUESTDATA)
        Dim l_oCnx As ADODB.Connection = Nothing
        Dim l_oCmd As ADODB.Command = Nothing
        Dim l_oRandom As Random = New Random()
        Dim l_arrIds As ArrayList
        Dim l_iTrans As Integer = 0
        Try
            ' The ids are parsed before a connection is opened.
            l_arrIds = m_IdList(m_Value(p_oValues, "IDTRSVIR"))
            l_oCnx = m_OpenConnection()
            ' BeginTrans returns the nesting level, which stays non-zero in l_iTrans until the
            ' commit. On failure, the Catch therefore passes the open transaction to
            ' FreeDbContext.
            l_iTrans = l_oCnx.BeginTrans()
            For Each l_lngId As Long In l_arrIds
                l_oCmd = m_NewCmd(l_oCnx, "SELECT COUNT(*) AS NB FROM VIR WHERE IDTRSVIR = ? AND VPNAME = ?", l_lngId, Entity_Name)
                ' Each transfer is checked inside the transaction. One id of another entity
                ' refuses the whole list, even after earlier ids were inserted.
                If CLng(l_oCmd.Execute().Fields("NB").Value) = 0 Then RaiseComException("IDS_RTRN_UNKNOWN_TRS")
                ' A new incident is open, with DATE_INC and STATUS_DATE set by the database. It
                ' has no type and no distributed user; ImplRunTypageInc fills these later. A
                ' missing user name is stored as "".
                m_Execute(l_oCnx, "INSERT INTO INCIDENT (VPNAME,IDTRSVIR,CODE,CAUSE,STATUS,DATE_INC,STATUS_DATE,VUNAME,FULLVUNAME,RANDOM)" & _
                          " VALUES (?,?,?,?,0,{fn now()},{fn now()},?,?,?)", _
                          Entity_Name, l_lngId, m_Value(p_oValues, "CODE"), m_Value(p_oValues, "CAUSE"), _
                          If(User_Name, ""), If(FullUser_Name, ""), CLng(l_oRandom.Next()))
            Next
            l_oCnx.CommitTrans()
            ' Reset after the commit, so the open transaction is no longer passed to
            ' FreeDbContext.
            l_iTrans = 0
            FreeDbContext(Nothing, l_oCmd, l_oCnx)
        Catch ex As Exception
            FreeDbContext(Nothing, l_oCmd, l_oCnx, l_iTrans)
            m_Raise("[23016]", ex)
        End Try
    End Sub

    ''' <summary>Sets the open incidents of p_oValues("IDINC") (comma-separated ids) to p_iStatus.</summary>
    Private Sub m_CloseInc(ByVal p_oValues As REQUESTDATA, ByVal p_iStatus As Integer)
        Dim l_oCnx As ADODB.Connection = Nothing
        Dim l_iTrans As Integer = 0
        ' The list is parsed before the Try, so a bad list raises before any connection is opened.
        Dim l_arrIds As ArrayList = m_IdList(m_Value(p_oValues, "IDINC"))
        Try
            l_oCnx = m_OpenConnection()
            l_iTrans = l_oCnx.BeginTrans()
            For Each l_lngId As Long In l_arrIds
                ' STATUS = 0 limits the change to open incidents. An id that is already withdrawn
                ' or cancelled, unknown, or of another entity changes nothing and raises nothing.
                ' VUNAME and FULLVUNAME record who closed the incident.
                m_Execute(l_oCnx, "UPDATE INCIDENT SET STATUS = ?, STATUS_DATE = {fn now()}, VUNAME = ?, FULLVUNAME = ?" & _
                          " WHERE IDINC = ? AND VPNAME = ? AND STATUS = 0", _
                          CLng(p_iStatus), If(User_Name, ""), If(FullUser_Name, ""), l_lngId, Entity_Name)
            Next
            l_oCnx.CommitTrans()
            l_iTrans = 0
        Finally
            ' There is no Catch here. The context is freed, with the transaction level still set
            ' if the loop failed, and the error reaches ImplRetraitInc or ImplAnnulInc, which
            ' raise it with their own code.
            FreeDbContext(Nothing, Nothing, l_oCnx, l_iTrans)
        End Try
    End Sub

    ''' <summary>Withdraws the open incidents p_oValues("IDINC").</summary>
    Public Sub ImplRetraitInc(ByVal p_oValues As REQUESTDATA)
        Try
            ' Status 1 means withdrawn.
            m_CloseInc(p_oValues, 1)
        Catch ex As Exception
            m_Raise("[23017]", ex)
        End Try
    End Sub

    ''' <summary>Cancels the open incidents p_oValues("IDINC").</summary>
    Public Sub ImplAnnulInc(ByVal p_oValues As REQUESTDATA)
        Try
            ' Status 2 means cancelled.
            m_CloseInc(p_oValues, 2)
        Catch ex As Exception
            m_Raise("[23018]", ex)
        End Try
    End Sub
#End Region

#Region "Runs"
    ''' <summary>
    ''' Gives each open incident of the entity with no type the type whose code is the incident's
    ''' code, then each open incident with no user the user of the distribution rule of its type.
    ''' Returns &lt;typage&gt; with the number of incidents typed and distributed.
    ''' </summary>
    Public Function ImplRunTypageInc() As String
        Dim l_oCnx As ADODB.Connection = Nothing
        Dim l_iTrans As Integer = 0
        Dim l_iNbType As Integer
        Dim l_iNbRep As Integer
        ImplRunTypageInc = ""
        Try
            l_oCnx = m_OpenConnection()
            ' Both updates run in one transaction, so either both are applied or neither is.
            l_iTrans = l_oCnx.BeginTrans()

            ' Typing runs first so that incidents typed here are distributed by the second update
            ' in the same run. EXISTS keeps incidents with no matching code out of the update and
            ' out of l_iNbType. MIN picks the lowest id when codes repeat: types 4 and 9 both with
            ' code X1 give id 4.
            l_iNbType = m_Execute(l_oCnx, "UPDATE INCIDENT SET IDTYPEINC = (SELECT MIN(TYPE_INC.IDTYPEINC) FROM TYPE_INC" & _
                                  " WHERE TYPE_INC.VPNAME = INCIDENT.VPNAME AND TYPE_INC.CODE = INCIDENT.CODE)" & _
                                  " WHERE INCIDENT.VPNAME = ? AND INCIDENT.STATUS = 0 AND INCIDENT.IDTYPEINC IS NULL" & _
                                  " AND EXISTS (SELECT 1 FROM TYPE_INC WHERE TYPE_INC.VPNAME = INCIDENT.VPNAME AND TYPE_INC.CODE = INCIDENT.CODE)", _
                                  Entity_Name)

            ' An incident still without a type matches no rule, since IDTYPEINC = NULL is never
            ' true. When one type has several rules, MIN takes the user name that sorts first.
            l_iNbRep = m_Execute(l_oCnx, "UPDATE INCIDENT SET VUNAME_REP = (SELECT MIN(REGLE_REP.VUNAME) FROM REGLE_REP" & _
                                 " WHERE REGLE_REP.VPNAME = INCIDENT.VPNAME AND REGLE_REP.IDTYPEINC = INCIDENT.IDTYPEINC)" & _
                                 " WHERE INCIDENT.VPNAME = ? AND INCIDENT.STATUS = 0 AND INCIDENT.VUNAME_REP IS NULL" & _
                                 " AND EXISTS (SELECT 1 FROM REGLE_REP WHERE REGLE_REP.VPNAME = INCIDENT.VPNAME AND REGLE_REP.IDTYPEINC = INCIDENT.IDTYPEINC)", _
                                 Entity_Name)

            l_oCnx.CommitTrans()
            l_iTrans = 0
            FreeDbContext(Nothing, Nothing, l_oCnx)
            ' Each count is the number of rows its update changed, so a run with nothing to do
            ' returns 0 and 0.
            ImplRunTypageInc = "<typage><nbtype>" & l_iNbType.ToString() & "</nbtype><nbrep>" & l_iNbRep.ToString() & "</nbrep></typage>"
        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx, l_iTrans)
            m_Raise("[23019]", ex)
        End Try
    End Function

    ''' <summary>
    ''' Withdraws the open incidents of the entity whose type has a withdrawal rule and that were
    ''' signalled at least the rule's number of days ago. Returns &lt;retraite&gt; with their number.
    ''' </summary>
    Public Function ImplRunRetraiteAuto() As String
        Dim l_strSQL As New StringBuilder("", 1024)
        Dim l_iNb As Integer
        ImplRunRetraiteAuto = ""
        Try
            ' The closing user is recorded. With no user name set, "$SYSTEM$" is recorded.
            l_strSQL.Append("UPDATE INCIDENT SET STATUS = 1, STATUS_DATE = {fn now()}, VUNAME = ?, FULLVUNAME = ?")
            l_strSQL.Append(" WHERE INCIDENT.VPNAME = ? AND INCIDENT.STATUS = 0 AND EXISTS (SELECT 1 FROM REG_RETRAIT")
            ' Incidents with no type never match a rule, because IDTYPEINC = NULL is never true,
            ' so they stay open.
            l_strSQL.Append(" WHERE REG_RETRAIT.VPNAME = INCIDENT.VPNAME AND REG_RETRAIT.IDTYPEINC = INCIDENT.IDTYPEINC AND ")
            ' The date test depends on the database type. Dsn_FiType 1 and 2 use their own date
            ' functions, and other types use the ODBC TIMESTAMPADD form. Each adds NB_JOURS days
            ' to the time the incident was signalled. With 30 days, an incident signalled at 10:00
            ' on the 1st of a 31-day month qualifies from 10:00 on the 31st.
            If Dsn_FiType = 1 Then
                l_strSQL.Append("DATEADD(day, REG_RETRAIT.NB_JOURS, INCIDENT.DATE_INC) <= GetDate())")
            ElseIf Dsn_FiType = 2 Then
                l_strSQL.Append("INCIDENT.DATE_INC + REG_RETRAIT.NB_JOURS <= SYSDATE)")
            Else
                l_strSQL.Append("TIMESTAMPADD(day, REG_RETRAIT.NB_JOURS, INCIDENT.DATE_INC) <= CURRENT_TIMESTAMP)")
            End If
            ' One statement with no explicit transaction. Its placeholders take, in order, the two
            ' user names, then Entity_Name.
            l_iNb = m_ExecuteAlone(l_strSQL.ToString(), If(User_Name, "$SYSTEM$"), If(FullUser_Name, "$SYSTEM$"), Entity_Name)
            ImplRunRetraiteAuto = "<retraite><nb>" & l_iNb.ToString() & "</nb></retraite>"
        Catch ex As Exception
            m_Raise("[23020]", ex)
        Finally
            l_strSQL = Nothing
        End Try
    End Function
#End Region

End Class
