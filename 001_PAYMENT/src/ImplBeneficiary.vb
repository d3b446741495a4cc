Imports System.Text
Imports COMMONPAY

Public Class ImplBeneficiary
    Inherits BASE


#Region " m_GetCreaBenefOpt "
    ''' <summary>
    ''' Reads the creation options of the given entity from BENEFFICREA and returns them as an opt
    ''' element holding actif and acccess children. The command belongs to the caller and is already
    ''' bound to an open connection; this method overwrites its CommandText and leaves it open.
    ''' </summary>
    Private Function m_GetCreaBenefOpt(ByVal p_strEntity As String, ByRef p_oCmd As ADODB.Command) As String
        Dim l_strBuff As New StringBuilder("", 1024)
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_query As New StringBuilder("", 512)

        m_GetCreaBenefOpt = ""

        Try

            l_query.Append("SELECT BENEFFICREA.STATUSBENEF,BENEFFICREA.ACCESSBENEF FROM BENEFFICREA WHERE BENEFFICREA.VPNAME='")
            ' Quotes in the entity are doubled so the name stays inside the SQL literal, e.g. A'B
            ' becomes A''B.
            l_query.Append(Replace(p_strEntity, "'", "''"))
            l_query.Append("'")
            p_oCmd.CommandText = l_query.ToString
            l_rs = p_oCmd.Execute

            l_strBuff.Append("<opt>")

            ' Only the first row is read. When the entity has no BENEFFICREA row, both children
            ' are omitted and the caller receives an empty opt element.
            If Not l_rs.EOF Then
                l_strBuff.Append("<actif>")
                l_strBuff.Append(l_rs.Fields("STATUSBENEF").Value)
                l_strBuff.Append("</actif>")
                ' The element is spelled acccess here, and any reader of this XML has to use the
                ' same spelling.
                l_strBuff.Append("<acccess>")
                l_strBuff.Append(l_rs.Fields("ACCESSBENEF").Value)
                l_strBuff.Append("</acccess>")
            End If

            l_strBuff.Append("</opt>")

            l_rs.Close()
            l_rs = Nothing

            l_query = Nothing

            m_GetCreaBenefOpt = l_strBuff.ToString

        Catch e As Exception

            l_query = Nothing
            l_strBuff = Nothing

            ' Only the recordset is released here; the command and the connection belong to the
            ' caller and are left for it to free.
            FreeDbContext(l_rs, Nothing, Nothing, 0)

            ' WriteStackTrace is set before raising, so only the first handler that reports
            ' attaches the trace. Any handler reached after that, such as the caller's if the
            ' error propagates, sends only the code and the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[18004]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[18004]" + e.Message)
            End If
        End Try

    End Function
#End Region

#Region " m_LstGrp "
    ''' <summary>
    ''' Lists the beneficiary groups of Entity_Name that have no AUTOACCBENE row for User_Name, as a
    ''' lstgrp element with one row per group. Each row holds idgrp and a CDATA desc; with no groups
    ''' the element is empty. Both names come from inherited state and must be set before the call,
    ''' and the caller's command is reused.
    ''' </summary>
    Private Function m_LstGrp(ByRef p_oCmd As ADODB.Command) As String
        Dim l_strBuff As New StringBuilder("", 1024)
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_query As New StringBuilder("", 512)

        m_LstGrp = ""

        Try

            l_query.Append("SELECT GRP_BENEF.IDGRP,GRP_BENEF.LIBELLE FROM GRP_BENEF WHERE GRP_BENEF.VPNAME='")
            l_query.Append(Entity_Name)
            ' The NOT IN subquery drops every group already linked to the current user in
            ' AUTOACCBENE, so only groups the user is not yet linked to are offered.
            l_query.Append("' and GRP_BENEF.IDGRP not in (select IDGRP from AUTOACCBENE where AUTOACCBENE.VUNAME='")
            l_query.Append(User_Name)
            l_query.Append("')")
            p_oCmd.CommandText = l_query.ToString
            l_rs = p_oCmd.Execute

            l_strBuff.Append("<lstgrp>")

            While Not l_rs.EOF

                l_strBuff.Append("<row>")
                l_strBuff.Append("<idgrp>")
                l_strBuff.Append(l_rs.Fields("IDGRP").Value)
                l_strBuff.Append("</idgrp>")
                ' CDATA keeps labels that contain angle brackets or ampersands from breaking the
                ' surrounding XML.
                l_strBuff.Append("<desc><![CDATA[")
                l_strBuff.Append(l_rs.Fields("LIBELLE").Value)
                l_strBuff.Append("]]></desc>")
                l_strBuff.Append("</row>")

                l_rs.MoveNext()
            End While

            l_rs.Close()
            l_rs = Nothing

            l_strBuff.Append("</lstgrp>")

            l_query = Nothing

            m_LstGrp = l_strBuff.ToString

        Catch e As Exception

            l_query = Nothing
            l_strBuff = Nothing

            ' As in m_GetCreaBenefOpt, only the recordset is freed, because the command and
            ' connection are the caller's.
            FreeDbContext(l_rs, Nothing, Nothing, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[18001]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[18001]" + e.Message)
            End If
        End Try

    End Function
#End Region

#Region " m_GetBenefSelectionRoots "
    ''' <summary>
    ''' Turns the decoded selection query sent back by the client into the subquery used for an ALL
    ''' selection. The returned text is always rebuilt from fixed parts for p_strEntity and
    ''' Entity_Name. Only the group number that follows l_strHead is taken from the input.
    ''' </summary>
    Private Function m_GetBenefSelectionRoots(ByVal p_strEntity As String, ByVal p_strRq As String) As String
        ' This is the same text as the selection query that ImplLstBenefAccess builds without a
        ' group filter, so a round trip reproduces it for the same entity.
        Dim l_strBase As String = "SELECT distinct BENEF.BENEF_NAME FROM BENEF LEFT OUTER JOIN BENEFFIACCESS ON BENEFFIACCESS.BENEF_NAME = BENEF.BENEF_NAME AND BENEFFIACCESS.VPNAME = '" + Replace(p_strEntity, "'", "''") + "' where  BENEF.VPNAME = '" + Entity_Name + "'"
        Dim l_strHead As String = " AND BENEF.BENEF_NAME IN (SELECT GRP_BENEF_LIST.BENEF_NAME FROM GRP_BENEF_LIST WHERE GRP_BENEF_LIST.IDGRP="
        Dim l_strTail As String = " AND GRP_BENEF_LIST.VPNAME='" + Entity_Name + "')"
        Dim l_intPos As Integer
        Dim l_strGrp As String
        Dim l_lngGrp As Long

        ' Empty input returns an empty string, which the ALL branch of ImplSetBenefAccess treats
        ' as having no selection, so it skips that branch.
        If String.IsNullOrEmpty(p_strRq) Then
            Return ""
        End If
        l_intPos = p_strRq.IndexOf(l_strHead, StringComparison.Ordinal)
        ' Without a group filter the whole input is replaced by the base query, and anything else
        ' the input contained is ignored.
        If l_intPos < 0 Then
            Return l_strBase
        End If
        l_strGrp = p_strRq.Substring(l_intPos + l_strHead.Length)
        ' The text after l_strHead must be a whole number followed exactly by l_strTail. For
        ' example, l_strHead then 42 then the tail for the current Entity_Name yields group 42. A
        ' value such as 4x2, or a tail naming another entity, fails the check and throws
        ' ArgumentException, which the caller turns into error 18002.
        If Not l_strGrp.EndsWith(l_strTail, StringComparison.Ordinal) OrElse Not Long.TryParse(l_strGrp.Substring(0, l_strGrp.Length - l_strTail.Length), l_lngGrp) Then
            Throw New ArgumentException("NB_REF_RQ")
        End If
        ' Reformatting the parsed Long normalises the number, e.g. 007 becomes 7, so only the
        ' number's canonical form reaches the SQL.
        Return l_strBase + l_strHead + l_lngGrp.ToString + l_strTail
    End Function
#End Region

#Region " ImplLstBenefAccess "
    ''' <summary>
    ''' Builds the beneficiary access page for p_strEntity: the echoed selection state, the
    ''' pagination, and a page of BENEF rows flagged by whether BENEFFIACCESS links them to that
    ''' entity. It then appends the applicant list, the group list and the creation options. When
    ''' p_strEntity is empty, only those last three parts are produced. p_strPageSize must convert
    ''' to Integer whenever rows are found, and so must a non-empty p_strCurrentPage; otherwise
    ''' error 18000 is raised.
    ''' </summary>
    Public Function ImplLstBenefAccess(ByVal p_strEntity As String,
                                  ByVal p_strCurrentPage As String,
                                  ByVal p_strPageSize As String,
                                  Optional ByVal p_strNbRef As String = "",
                                  Optional ByVal p_strNbRefRmv As String = "",
                                  Optional ByVal p_NbRefAll As String = "",
                                  Optional ByVal p_strGrp As String = ""
                                  ) As String

        Dim l_strBuff As New StringBuilder("", 1024)
        Dim l_strWhere As New StringBuilder("", 256)
        Dim l_query As New StringBuilder("", 256)
        Dim l_query_cnt As New StringBuilder("", 256)
        Dim l_oConn As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_arrRs As Array
        Dim l_intRow As Integer
        Dim l_strBuffRq As New StringBuilder("", 256)
        ' The ORDERPAY instance is used only to fetch the applicant list over this method's
        ' command.
        Dim l_rf As New ORDERPAY
        ImplLstBenefAccess = ""

        Try

            'ouverture de connexions
            InitCommand(l_oCmd, True)
            ' The cursor location is set before Open, so the recordsets opened through this
            ' connection use a client-side cursor and can be positioned with Move and read in
            ' blocks with GetRows.
            l_oConn.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
            l_oConn.Open(Dsn_Fi)
            InitConnection(l_oConn)
            l_oCmd.ActiveConnection = l_oConn

            '--condition de filtrage
            If Not String.IsNullOrEmpty(p_strEntity) Then

                'group
                If Not String.IsNullOrEmpty(p_strGrp) Then
                    ' The group filter is shared by the count query, the page query and the
                    ' encoded selection query, so all three describe the same set. Its text must
                    ' stay identical to l_strHead and l_strTail in m_GetBenefSelectionRoots, which
                    ' parses the group number back out of it.
                    l_strWhere.Append(" AND BENEF.BENEF_NAME IN (SELECT GRP_BENEF_LIST.BENEF_NAME FROM GRP_BENEF_LIST WHERE GRP_BENEF_LIST.IDGRP=")
                    l_strWhere.Append(p_strGrp)
                    l_strWhere.Append(" AND GRP_BENEF_LIST.VPNAME='")
                    l_strWhere.Append(Entity_Name)
                    l_strWhere.Append("')")

                End If

                'nombre d'elements
                l_query_cnt.Append(
                                               " select COUNT(distinct BENEF.BENEF_NAME) AS NUMELMNT from BENEF LEFT OUTER JOIN BENEFFIACCESS ON BENEFFIACCESS.BENEF_NAME = BENEF.BENEF_NAME AND BENEFFIACCESS.VPNAME = '" _
                                            )
                ' The count uses COUNT(distinct BENEF_NAME) because the page query is DISTINCT.
                ' The left join on BENEFFIACCESS for p_strEntity keeps beneficiaries that have no
                ' access row, while BENEF itself is filtered on Entity_Name.
                l_query_cnt.Append(Replace(p_strEntity, "'", "''"))
                l_query_cnt.Append("' where ")
                l_query_cnt.Append(" BENEF.VPNAME = '" + Entity_Name)
                l_query_cnt.Append("'")

                If l_strWhere.Length <> 0 Then
                    l_query_cnt.Append(l_strWhere.ToString)
                End If

                'query recherche
                l_query.Append(
                                               " select distinct BENEF.BENEF_NAME,BENEF.BENEF_LABEL,CASE WHEN BENEFFIACCESS.BENEF_NAME IS NULL THEN 0 ELSE 1 END AS ACC,BENEF.BENEF_BANK_COUNTRY,BENEF.BENEF_RIB,BENEF.BENEF_BANK_NAME,BENEF.SOURCE from BENEF LEFT OUTER JOIN BENEFFIACCESS ON BENEFFIACCESS.BENEF_NAME = BENEF.BENEF_NAME AND BENEFFIACCESS.VPNAME = '" _
                                            )
                ' ACC is 1 when a BENEFFIACCESS row links the beneficiary to p_strEntity and 0
                ' otherwise. The column order here fixes the GetValue indexes below: 0 name, 1
                ' label, 2 ACC, 3 bank country, 4 RIB, 5 bank name, 6 SOURCE.
                l_query.Append(Replace(p_strEntity, "'", "''"))
                l_query.Append("' where ")
                l_query.Append(" BENEF.VPNAME = '" + Entity_Name)
                l_query.Append("'")

                If l_strWhere.Length <> 0 Then
                    l_query.Append(l_strWhere.ToString)
                End If

                ' The values element echoes the pending add list, remove list and all mode, so the
                ' client keeps its selection while moving between pages.
                l_strBuff.Append("<values>")
                l_strBuff.Append("<nb_ref><![CDATA[")
                l_strBuff.Append(p_strNbRef)
                l_strBuff.Append("]]></nb_ref>")

                l_strBuff.Append("<nb_ref_rmv><![CDATA[")
                l_strBuff.Append(p_strNbRefRmv)
                l_strBuff.Append("]]></nb_ref_rmv>")

                l_strBuff.Append("<nb_ref_all><![CDATA[")
                ' Of the three echoed values, only the all-mode value is trimmed; the add and
                ' remove lists are written exactly as received.
                l_strBuff.Append(p_NbRefAll.Trim)
                l_strBuff.Append("]]></nb_ref_all>")

                l_strBuff.Append("<nb_ref_rq><![CDATA[")
                l_strBuffRq.Append(
                                               "SELECT distinct BENEF.BENEF_NAME FROM BENEF LEFT OUTER JOIN BENEFFIACCESS ON BENEFFIACCESS.BENEF_NAME = BENEF.BENEF_NAME AND BENEFFIACCESS.VPNAME = '" _
                                            )
                ' nb_ref_rq carries this selection query in base64. ImplSetBenefAccess decodes it,
                ' and m_GetBenefSelectionRoots accepts it only in exactly this shape.
                l_strBuffRq.Append(Replace(p_strEntity, "'", "''"))
                l_strBuffRq.Append("' where ")
                l_strBuffRq.Append(" BENEF.VPNAME = '" + Entity_Name)
                l_strBuffRq.Append("'")

                If l_strWhere.Length <> 0 Then
                    l_strBuffRq.Append(l_strWhere.ToString)
                End If
                l_strBuff.Append(TxtToBase64(l_strBuffRq.ToString))
                l_strBuff.Append("]]></nb_ref_rq>")


                l_strBuff.Append("</values>")

                ' GetPagination receives the count query and the shared command before the page
                ' query is placed on that command; the CommandText is overwritten right after.
                l_strBuff.Append(GetPagination(p_strCurrentPage, p_strPageSize, l_query_cnt.ToString, l_oCmd, ""))

                l_oCmd.CommandText = l_query.ToString
                ' The builder is cleared once the command holds its own string copy of the text.
                l_query.Remove(0, l_query.Length)

                l_rs = l_oCmd.Execute

                ' When the query returns no rows, no benef element is written and l_arrRs is never
                ' assigned.
                If Not l_rs.EOF Then

                    If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                        ' This skips the rows of earlier pages. For example, page 3 with a page
                        ' size of 20 moves past 40 rows, and GetRows then reads at most 20; with
                        ' no page given, the first page is read.
                        l_rs.Move((CType(p_strCurrentPage, Integer) - 1) * CType(p_strPageSize, Integer))
                        l_arrRs = l_rs.GetRows(CType(p_strPageSize, Integer))
                    Else
                        l_arrRs = l_rs.GetRows(CType(p_strPageSize, Integer))
                    End If
                    l_rs.Close()
                    l_rs = Nothing

                    l_strBuff.Append("<benef>")

                    ' GetRows returns an array indexed by field then row, so dimension 1 is the
                    ' number of rows actually read. On the last page this can be fewer than the
                    ' page size.
                    For l_intRow = 0 To l_arrRs.GetLength(1) - 1
                        ' The a attribute carries ACC, which is 0 or 1.
                        l_strBuff.Append("<row a=""")
                        l_strBuff.Append(l_arrRs.GetValue(2, l_intRow))
                        l_strBuff.Append(""">")
                        l_strBuff.Append("<id>")
                        l_strBuff.Append(GetStrToId(l_arrRs.GetValue(0, l_intRow).ToString))
                        l_strBuff.Append("</id>")

                        l_strBuff.Append("<desc><![CDATA[")
                        l_strBuff.Append(l_arrRs.GetValue(0, l_intRow))
                        l_strBuff.Append("-")
                        l_strBuff.Append(l_arrRs.GetValue(1, l_intRow))
                        l_strBuff.Append("]]></desc>")

                        l_strBuff.Append("<bankid><![CDATA[")
                        l_strBuff.Append(l_arrRs.GetValue(3, l_intRow))
                        ' bankid is the bank country followed directly by the RIB with no
                        ' separator, so FR and 123 give FR123.
                        l_strBuff.Append(l_arrRs.GetValue(4, l_intRow))
                        l_strBuff.Append("]]></bankid>")

                        l_strBuff.Append("<bankname><![CDATA[")
                        l_strBuff.Append(l_arrRs.GetValue(5, l_intRow))
                        l_strBuff.Append("]]></bankname>")

                        l_strBuff.Append("<bankcountry><![CDATA[")
                        l_strBuff.Append(l_arrRs.GetValue(3, l_intRow))
                        l_strBuff.Append("]]></bankcountry>")

                        ' Any non-zero SOURCE is reported as 1, so src is always either 0 or 1.
                        If CType(l_arrRs.GetValue(6, l_intRow), Integer) = 0 Then
                            l_strBuff.Append("<src>0</src>")
                        Else
                            l_strBuff.Append("<src>1</src>")
                        End If

                        l_strBuff.Append("</row>")
                    Next

                    l_strBuff.Append("</benef>")
                Else
                    l_rs = Nothing
                End If
            End If

            ' Entity_Name is copied to the ORDERPAY instance before the call, which then runs on
            ' this method's command and connection.
            l_rf.Entity_Name = Entity_Name
            l_strBuff.Append(l_rf.ImplLstApplicant("1", "1000", l_oCmd))
            l_rf = Nothing

            ' Both helpers reuse l_oCmd, so they must run before the command is released below.
            ' m_LstGrp filters on Entity_Name, while m_GetCreaBenefOpt uses p_strEntity even when
            ' it is empty.
            l_strBuff.Append(m_LstGrp(l_oCmd))
            l_strBuff.Append(m_GetCreaBenefOpt(p_strEntity, l_oCmd))

            l_oCmd = Nothing

            l_oConn.Close()
            l_oConn = Nothing

            l_query = Nothing
            l_query_cnt = Nothing
            l_strBuffRq = Nothing

            ImplLstBenefAccess = l_strBuff.ToString

        Catch e As Exception

            l_strBuff = Nothing
            l_rf = Nothing

            l_query = Nothing
            l_query_cnt = Nothing

            l_strBuffRq = Nothing

            ' FreeDbContext receives whichever of the recordset, command and connection are still
            ' set, with 0 because this method never calls BeginTrans.
            FreeDbContext(l_rs, l_oCmd, l_oConn, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[18000]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[18000]" + e.Message)
            End If
        End Try
    End Function
#End Region

#Region " ImplSetBenefAccess "
    ''' <summary>
    ''' Applies the client's access selection for p_strEntity to BENEFFIACCESS inside one
    ''' transaction. Individual entries go through goAsyncMode together with the table and key
    ''' column. In ALL mode every beneficiary of the rebuilt selection is first unlinked and then
    ''' relinked, except those listed in l_strWhere after goAsyncMode returns.
    ''' </summary>
    Public Sub ImplSetBenefAccess(ByVal p_strEntity As String,
                              ByRef p_arrValues As REQUESTDATA)
        Dim l_oConn As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_query As New StringBuilder("", 512)
        Dim l_arrNbRef As String() = Nothing
        Dim l_strWhere As New StringBuilder("", 3072)
        Dim l_strDeleteRequest As String = ""
        Dim l_strAddRequest As String = ""
        Dim l_strSelectionMode As String = ""
        Dim l_strSelectionRoots As String = ""
        Dim l_intTransId As Integer = 0
        Try
            'ouverture de connexions
            InitCommand(l_oCmd, True)
            l_oConn.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
            l_oConn.Open(Dsn_Fi)
            InitConnection(l_oConn)
            l_oCmd.ActiveConnection = l_oConn

            'ouverture de transaction
            l_intTransId = l_oConn.BeginTrans()

            'liste des codes biq a ajouter
            If Not p_arrValues.Item("NB_REF") Is Nothing Then
                ' Each request key is optional, and a missing key leaves the empty default in
                ' place. For example, without NB_REF_RQ there are no selection roots and the ALL
                ' branch is skipped.
                l_strAddRequest = p_arrValues.Item("NB_REF").ToString()
            End If

            'liste des codes biq a supprimer
            If Not p_arrValues.Item("NB_REF_RMV") Is Nothing Then
                l_strDeleteRequest = p_arrValues.Item("NB_REF_RMV").ToString()
            End If

            'mode de selection ALL ou AJAX
            If Not p_arrValues.Item("NB_REF_ALL") Is Nothing Then
                l_strSelectionMode = p_arrValues.Item("NB_REF_ALL").ToString()
            End If

            'sous requete de selection en cas de selection ALL
            If Not p_arrValues.Item("NB_REF_RQ") Is Nothing Then
                ' The encoded query is decoded and then rebuilt by m_GetBenefSelectionRoots. A
                ' malformed group filter throws there, and the whole update fails with error 18002
                ' before any statement runs.
                l_strSelectionRoots = m_GetBenefSelectionRoots(p_strEntity, Me.Base64ToTxt(p_arrValues.Item("NB_REF_RQ").ToString()))
            End If

            ' l_strWhere and l_arrNbRef start empty and are read after this call. The call is
            ' passed the table BENEFFIACCESS, the column BENEFFIACCESS.BENEF_NAME and a
            ' single-quote character.
            goAsyncMode(l_strSelectionMode, l_strSelectionRoots, l_strDeleteRequest, l_strAddRequest, l_strWhere, l_arrNbRef, l_oCmd, "BENEFFIACCESS", "BENEFFIACCESS.BENEF_NAME", "'", True)

            ' String.Compare is case-sensitive here, so only the exact text ALL, with non-empty
            ' roots, selects the bulk path.
            If String.Compare(l_strSelectionMode, "ALL") = 0 AndAlso Not String.IsNullOrEmpty(l_strSelectionRoots) Then
                ' Deleting first removes every existing link for the selection, so the insert that
                ' follows cannot add a second row for the same beneficiary.
                l_query.Append(" DELETE FROM BENEFFIACCESS WHERE BENEFFIACCESS.BENEF_NAME in (")
                l_query.Append(l_strSelectionRoots)
                l_query.Append(") ")

                l_query.Append(" AND BENEFFIACCESS.VPNAME = '")
                l_query.Append(Replace(p_strEntity, "'", "''"))
                l_query.Append("'")

                l_oCmd.CommandText = l_query.ToString
                l_query.Remove(0, l_query.Length)

                l_oCmd.Execute()

                ' Relinks the selected beneficiaries that belong to Entity_Name while skipping
                ' those in l_strWhere. For example, a selection of A, B and C with B in l_strWhere
                ' ends with links for A and C only.
                l_query.Append(" INSERT INTO BENEFFIACCESS (VPNAME,BENEF_NAME) SELECT '")
                l_query.Append(Replace(p_strEntity, "'", "''"))
                l_query.Append("',BENEF.BENEF_NAME FROM BENEF WHERE BENEF.BENEF_NAME in (")
                l_query.Append(l_strSelectionRoots)
                l_query.Append(") ")
                l_query.Append(" AND BENEF.VPNAME = '" + Entity_Name)
                l_query.Append("'")

                If l_strWhere.Length <> 0 Then
                    l_query.Append(" and BENEF.BENEF_NAME not in (")
                    l_query.Append(l_strWhere.ToString)
                    l_query.Append(")")

                End If

                l_oCmd.CommandText = l_query.ToString

                l_oCmd.Execute()

            End If

            ' The commit comes only after the goAsyncMode changes and the ALL rewrite have all
            ' succeeded. Any earlier exception reaches the handler with the transaction still
            ' open.
            l_oConn.CommitTrans()

            l_oCmd = Nothing

            l_oConn.Close()
            l_oConn = Nothing

            l_query = Nothing
            l_strWhere = Nothing

        Catch e As Exception
            l_query = Nothing
            l_strWhere = Nothing

            ' Unlike the list methods, this handler passes the level returned by BeginTrans,
            ' because a transaction was opened before any statement ran.
            FreeDbContext(Nothing, l_oCmd, l_oConn, l_intTransId)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[18002]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[18002]" + e.Message)
            End If
        End Try
    End Sub
#End Region

#Region " ImplSetCreaBenefOption "
    ''' <summary>
    ''' Replaces the BENEFFICREA row of p_strEntity with the ACTIF and ACCESS values from the
    ''' request, inside one transaction.
    ''' </summary>
    Public Sub ImplSetCreaBenefOption(ByVal p_strEntity As String,
                              ByRef p_arrValues As REQUESTDATA)
        Dim l_oConn As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_query As New StringBuilder("", 512)
        Dim l_strWhere As New StringBuilder("", 3072)
        Dim l_strActif As String = ""
        Dim l_strAccess As String = ""
        Dim l_intTransId As Integer = 0
        Try
            'ouverture de connexions
            InitCommand(l_oCmd, True)
            l_oConn.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
            l_oConn.Open(Dsn_Fi)
            InitConnection(l_oConn)
            l_oCmd.ActiveConnection = l_oConn

            'ouverture de transaction
            l_intTransId = l_oConn.BeginTrans()

            ' Both values are parsed as Long and written back as text, so only integers reach the
            ' INSERT. For example, " 01" gives 1, while non-numeric text throws and raises error
            ' 18003 before anything is deleted.
            l_strActif = Long.Parse(p_arrValues.Item("ACTIF").ToString).ToString
            l_strAccess = Long.Parse(p_arrValues.Item("ACCESS").ToString).ToString

            ' Delete followed by insert leaves exactly one row written by this method for the
            ' entity, whether or not a row existed before.
            l_query.Append(" DELETE FROM BENEFFICREA WHERE BENEFFICREA.VPNAME = '")
            l_query.Append(Replace(p_strEntity, "'", "''"))
            l_query.Append("'")

            l_oCmd.CommandText = l_query.ToString
            l_query.Remove(0, l_query.Length)

            l_oCmd.Execute()

            l_query.Append(" INSERT INTO BENEFFICREA (VPNAME,STATUSBENEF,ACCESSBENEF) VALUES ('")
            l_query.Append(Replace(p_strEntity, "'", "''"))
            l_query.Append("',")
            l_query.Append(l_strActif)
            l_query.Append(",")
            l_query.Append(l_strAccess)
            l_query.Append(")")

            l_oCmd.CommandText = l_query.ToString

            l_oCmd.Execute()

            l_oConn.CommitTrans()

            l_oCmd = Nothing

            l_oConn.Close()
            l_oConn = Nothing

            l_query = Nothing

        Catch e As Exception
            l_query = Nothing

            FreeDbContext(Nothing, l_oCmd, l_oConn, l_intTransId)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[18003]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[18003]" + e.Message)
            End If
        End Try
    End Sub
#End Region

#Region " ImplLstUsrCreaBenef "
    ''' <summary>
    ''' Lists the users of Entity_Name for the creation-access screen: the echoed selection state,
    ''' the pagination, and a page of UTILS rows. A row's a attribute is 1 when BENEFUSRCREA links
    ''' that user to the entity.
    ''' </summary>
    Public Function ImplLstUsrCreaBenef(ByVal p_strCurrentPage As String,
                                  ByVal p_strPageSize As String,
                                  Optional ByVal p_strNbRef As String = "",
                                  Optional ByVal p_strNbRefRmv As String = "",
                                  Optional ByVal p_NbRefAll As String = ""
                                  ) As String

        Dim l_strBuff As New StringBuilder("", 1024)
        Dim l_strWhere As New StringBuilder("", 256)
        Dim l_query As New StringBuilder("", 256)
        Dim l_oConn As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_arrRs As Array
        Dim l_intRow As Integer
        Dim l_strBuffRq As New StringBuilder("", 256)

        ImplLstUsrCreaBenef = ""

        Try

            'ouverture de connexions
            InitCommand(l_oCmd, True)
            l_oConn.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
            l_oConn.Open(Dsn_Fi)
            InitConnection(l_oConn)
            l_oCmd.ActiveConnection = l_oConn

            'nombre d'elements
            l_strWhere.Append(" select COUNT(*) AS NUMELMNT from UTILS LEFT OUTER JOIN BENEFUSRCREA ON BENEFUSRCREA.VUNAME = UTILS.VUNAME AND BENEFUSRCREA.VPNAME = '")
            ' Despite its name, l_strWhere holds the full count query passed to GetPagination
            ' here, not a filter.
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("' where ")
            l_strWhere.Append(" UTILS.VPNAME = '" + Entity_Name)
            l_strWhere.Append("'")

            'query recherche
            l_query.Append(" select UTILS.VUNAME,CASE WHEN BENEFUSRCREA.VUNAME IS NULL THEN 0 ELSE 1 END AS ACC,UTILS.NOM_UTIL,UTILS.PRENOM_UTIL from UTILS LEFT OUTER JOIN BENEFUSRCREA ON BENEFUSRCREA.VUNAME = UTILS.VUNAME AND BENEFUSRCREA.VPNAME = '")
            ' The column order fixes the indexes below: 0 VUNAME, 1 ACC, 2 NOM_UTIL, 3
            ' PRENOM_UTIL.
            l_query.Append(Entity_Name)
            l_query.Append("' where ")
            l_query.Append(" UTILS.VPNAME = '" + Entity_Name)
            l_query.Append("'")

            l_strBuff.Append("<values>")

            l_strBuff.Append("<nb_ref><![CDATA[")
            l_strBuff.Append(p_strNbRef)
            l_strBuff.Append("]]></nb_ref>")

            l_strBuff.Append("<nb_ref_rmv><![CDATA[")
            l_strBuff.Append(p_strNbRefRmv)
            l_strBuff.Append("]]></nb_ref_rmv>")

            l_strBuff.Append("<nb_ref_all><![CDATA[")
            l_strBuff.Append(p_NbRefAll.Trim)
            l_strBuff.Append("]]></nb_ref_all>")

            l_strBuff.Append("<nb_ref_rq><![CDATA[")
            ' The encoded selection query has no filter. ImplSetBenefUsrAccess only checks that
            ' its decoded form is non-empty and then uses its own fixed query.
            l_strBuffRq.Append(" select UTILS.VUNAME from UTILS LEFT OUTER JOIN BENEFUSRCREA ON BENEFUSRCREA.VUNAME = UTILS.VUNAME AND BENEFUSRCREA.VPNAME = '")
            l_strBuffRq.Append(Entity_Name)
            l_strBuffRq.Append("' where ")
            l_strBuffRq.Append(" UTILS.VPNAME = '" + Entity_Name)
            l_strBuffRq.Append("'")
            l_strBuff.Append(TxtToBase64(l_strBuffRq.ToString))
            l_strBuff.Append("]]></nb_ref_rq>")


            l_strBuff.Append("</values>")


            l_strBuff.Append(GetPagination(p_strCurrentPage, p_strPageSize, l_strWhere.ToString, l_oCmd, ""))

            l_oCmd.CommandText = l_query.ToString
            l_query.Remove(0, l_query.Length)

            l_rs = l_oCmd.Execute

            If Not l_rs.EOF Then

                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    ' Paging works as in ImplLstBenefAccess; page 2 with a page size of 50 skips
                    ' 50 rows and reads up to 50.
                    l_rs.Move((CType(p_strCurrentPage, Integer) - 1) * CType(p_strPageSize, Integer))
                    l_arrRs = l_rs.GetRows(CType(p_strPageSize, Integer))
                Else
                    l_arrRs = l_rs.GetRows(CType(p_strPageSize, Integer))
                End If
                l_rs.Close()
                l_rs = Nothing

                l_strBuff.Append("<usr>")

                For l_intRow = 0 To l_arrRs.GetLength(1) - 1
                    l_strBuff.Append("<row a=""")
                    l_strBuff.Append(l_arrRs.GetValue(1, l_intRow))
                    l_strBuff.Append(""">")
                    l_strBuff.Append("<id>")
                    l_strBuff.Append(GetStrToId(l_arrRs.GetValue(0, l_intRow).ToString))
                    l_strBuff.Append("</id>")

                    ' desc reads as VUNAME, then a spaced dash, then NOM_UTIL and PRENOM_UTIL
                    ' separated by a space.
                    l_strBuff.Append("<desc><![CDATA[")
                    l_strBuff.Append(l_arrRs.GetValue(0, l_intRow))
                    l_strBuff.Append(" - ")
                    l_strBuff.Append(l_arrRs.GetValue(2, l_intRow))
                    l_strBuff.Append(" ")
                    l_strBuff.Append(l_arrRs.GetValue(3, l_intRow))
                    l_strBuff.Append("]]></desc>")

                    l_strBuff.Append("</row>")
                Next

                l_strBuff.Append("</usr>")
            Else
                l_rs = Nothing
            End If

            l_oCmd = Nothing

            l_oConn.Close()
            l_oConn = Nothing

            l_strWhere = Nothing

            l_strBuffRq = Nothing

            l_query = Nothing


            ImplLstUsrCreaBenef = l_strBuff.ToString

        Catch e As Exception

            l_strBuff = Nothing
            l_strWhere = Nothing

            l_strBuffRq = Nothing

            l_query = Nothing

            FreeDbContext(l_rs, l_oCmd, l_oConn, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[18005]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[18005]" + e.Message)
            End If
        End Try
    End Function
#End Region

#Region " ImplSetBenefUsrAccess "
    ''' <summary>
    ''' Applies the client's user selection to BENEFUSRCREA for Entity_Name inside one transaction,
    ''' following the same steps as ImplSetBenefAccess does for beneficiaries.
    ''' </summary>
    Public Sub ImplSetBenefUsrAccess(ByRef p_arrValues As REQUESTDATA)
        Dim l_oConn As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_query As New StringBuilder("", 512)
        Dim l_arrNbRef As String() = Nothing
        Dim l_strWhere As New StringBuilder("", 3072)
        Dim l_strDeleteRequest As String = ""
        Dim l_strAddRequest As String = ""
        Dim l_strSelectionMode As String = ""
        Dim l_strSelectionRoots As String = ""
        Dim l_intTransId As Integer = 0
        Try
            'ouverture de connexions
            InitCommand(l_oCmd, True)
            l_oConn.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
            l_oConn.Open(Dsn_Fi)
            InitConnection(l_oConn)
            l_oCmd.ActiveConnection = l_oConn

            'ouverture de transaction
            l_intTransId = l_oConn.BeginTrans()

            'liste des codes biq a ajouter
            If Not p_arrValues.Item("NB_REF") Is Nothing Then
                l_strAddRequest = p_arrValues.Item("NB_REF").ToString()
            End If

            'liste des codes biq a supprimer
            If Not p_arrValues.Item("NB_REF_RMV") Is Nothing Then
                l_strDeleteRequest = p_arrValues.Item("NB_REF_RMV").ToString()
            End If

            'mode de selection ALL ou AJAX
            If Not p_arrValues.Item("NB_REF_ALL") Is Nothing Then
                l_strSelectionMode = p_arrValues.Item("NB_REF_ALL").ToString()
            End If

            'sous requete de selection en cas de selection ALL
            If Not p_arrValues.Item("NB_REF_RQ") Is Nothing Then
                ' The decoded text is only tested for emptiness and is then replaced by a fixed
                ' query over UTILS for Entity_Name, so no part of the client's text reaches the
                ' SQL.
                l_strSelectionRoots = Me.Base64ToTxt(p_arrValues.Item("NB_REF_RQ").ToString())
                If Not String.IsNullOrEmpty(l_strSelectionRoots) Then
                    l_strSelectionRoots = " select UTILS.VUNAME from UTILS LEFT OUTER JOIN BENEFUSRCREA ON BENEFUSRCREA.VUNAME = UTILS.VUNAME AND BENEFUSRCREA.VPNAME = '" + Entity_Name + "' where  UTILS.VPNAME = '" + Entity_Name + "'"
                End If
            End If

            goAsyncMode(l_strSelectionMode, l_strSelectionRoots, l_strDeleteRequest, l_strAddRequest, l_strWhere, l_arrNbRef, l_oCmd, "BENEFUSRCREA", "BENEFUSRCREA.VUNAME", "'", True)

            ' The comparison is case-sensitive, so only the exact text ALL, together with a
            ' non-empty selection, runs the bulk delete and insert.
            If String.Compare(l_strSelectionMode, "ALL") = 0 AndAlso Not String.IsNullOrEmpty(l_strSelectionRoots) Then
                l_query.Append(" DELETE FROM BENEFUSRCREA WHERE BENEFUSRCREA.VUNAME in (")
                l_query.Append(l_strSelectionRoots)
                l_query.Append(") ")

                l_query.Append(" AND BENEFUSRCREA.VPNAME = '")
                l_query.Append(Entity_Name)
                l_query.Append("'")

                l_oCmd.CommandText = l_query.ToString
                l_query.Remove(0, l_query.Length)

                l_oCmd.Execute()

                ' The insert relinks every selected user of Entity_Name except those that
                ' goAsyncMode left in l_strWhere.
                l_query.Append(" INSERT INTO BENEFUSRCREA (VPNAME,VUNAME) SELECT '")
                l_query.Append(Entity_Name)
                l_query.Append("',UTILS.VUNAME FROM UTILS WHERE UTILS.VUNAME in (")
                l_query.Append(l_strSelectionRoots)
                l_query.Append(") ")
                l_query.Append(" AND UTILS.VPNAME = '" + Entity_Name)
                l_query.Append("'")

                If l_strWhere.Length <> 0 Then
                    l_query.Append(" and UTILS.VUNAME not in (")
                    l_query.Append(l_strWhere.ToString)
                    l_query.Append(")")

                End If

                l_oCmd.CommandText = l_query.ToString

                l_oCmd.Execute()

            End If

            l_oConn.CommitTrans()

            l_oCmd = Nothing

            l_oConn.Close()
            l_oConn = Nothing

            l_query = Nothing
            l_strWhere = Nothing

        Catch e As Exception
            l_query = Nothing
            l_strWhere = Nothing


            FreeDbContext(Nothing, l_oCmd, l_oConn, l_intTransId)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[18006]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[18006]" + e.Message)
            End If
        End Try
    End Sub
#End Region

#Region "ImplLstElmntBenef"
    ''' <summary>
    ''' Returns the distinct values of the BENEF column named by p_strElmntName for Entity_Name as a
    ''' paged usr element of desc rows. The values can be limited to those starting with
    ''' p_strElmntValStartBy, and blacklisted labels or RIBs are left out.
    ''' </summary>
    Public Function ImplLstElmntBenef(ByVal p_strElmntName As String,
       ByVal p_strElmntValStartBy As String,
       ByVal p_strCurrentPage As String,
       ByVal p_strPageSize As String) As String
        Dim l_strBuff As New StringBuilder("", 1024)
        Dim l_query_cnt As New StringBuilder("", 256)
        Dim l_query As New StringBuilder("", 256)
        Dim l_strWhereCond As New StringBuilder("", 128)
        Dim l_oConn As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_arrRs As Array
        Dim l_intRow As Integer
        ImplLstElmntBenef = ""

        Try
            ' Trim throws on Nothing, which is then raised as error 18006. Whitespace-only input
            ' means no prefix filter is applied.
            p_strElmntValStartBy = p_strElmntValStartBy.Trim

            If Not String.IsNullOrEmpty(p_strElmntValStartBy) Then    'cas affichage default
                l_strWhereCond.Append(" AND BENEF.")
                l_strWhereCond.Append(p_strElmntName)
                ' The N prefix makes the pattern a Unicode literal. Quotes are doubled and a
                ' percent sign is appended, so the input ab matches every value that starts with
                ' ab.
                l_strWhereCond.Append(" LIKE N'")
                l_strWhereCond.Append(p_strElmntValStartBy.Replace("'", "''"))
                l_strWhereCond.Append("%'")
            End If

            ' Only BENEF_LABEL and BENEF_RIB get an AFBLACKLISTBENEF exclusion; any other column
            ' is listed without one. The match is case-sensitive.
            If String.Compare(p_strElmntName, "BENEF_LABEL") = 0 Then
                l_strWhereCond.Append(" AND BENEF.BENEF_LABEL NOT IN (SELECT AFBLACKLISTBENEF.BENEF_RAISOC FROM AFBLACKLISTBENEF WHERE AFBLACKLISTBENEF.VPNAME = '")
                l_strWhereCond.Append(Entity_Name)
                l_strWhereCond.Append("')")
            ElseIf String.Compare(p_strElmntName, "BENEF_RIB") = 0 Then
                l_strWhereCond.Append(" AND BENEF.BENEF_RIB NOT IN (SELECT AFBLACKLISTBENEF.BENEF_RIB FROM AFBLACKLISTBENEF WHERE AFBLACKLISTBENEF.BENEF_RIB IS NOT NULL AND AFBLACKLISTBENEF.VPNAME = '")
                l_strWhereCond.Append(Entity_Name)
                l_strWhereCond.Append("')")
            End If


            ' GROUP BY makes each value appear once. It has to stay last in l_strWhereCond,
            ' because the page query appends ORDER BY right after it.
            l_strWhereCond.Append(" GROUP BY BENEF.")
            l_strWhereCond.Append(p_strElmntName)

            InitCommand(l_oCmd, True)
            l_oConn.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
            ' For Dsn_FiType 1 the isolation level is set to read uncommitted before Open; any
            ' other value keeps the provider's default.
            If Dsn_FiType = 1 Then
                l_oConn.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_oConn.Open(Dsn_Fi)
            InitConnection(l_oConn)
            l_oCmd.ActiveConnection = l_oConn

            'nombre d'elements

            l_query_cnt.Append(" SELECT COUNT(*) AS NUMELMNT FROM (SELECT BENEF.")
            ' The count wraps the grouped query in the derived table TAB, so COUNT(*) counts
            ' distinct values rather than BENEF rows. For example, three rows that share two
            ' labels count as 2.
            l_query_cnt.Append(p_strElmntName)
            l_query_cnt.Append(" FROM BENEF WHERE BENEF.VPNAME = '")
            l_query_cnt.Append(Entity_Name)
            l_query_cnt.Append("'")
            l_query_cnt.Append(l_strWhereCond.ToString)
            l_query_cnt.Append(") TAB")

            l_query.Append(" SELECT BENEF.")
            l_query.Append(p_strElmntName)
            l_query.Append(" FROM BENEF WHERE BENEF.VPNAME = '")
            l_query.Append(Entity_Name)
            l_query.Append("'")
            l_query.Append(l_strWhereCond.ToString)
            l_query.Append(" ORDER BY BENEF.")
            l_query.Append(p_strElmntName)
            l_query.Append(" ASC")

            l_strBuff.Append(GetPagination(p_strCurrentPage, p_strPageSize, l_query_cnt.ToString, l_oCmd, ""))

            l_oCmd.CommandText = l_query.ToString
            l_query.Remove(0, l_query.Length)

            l_rs = l_oCmd.Execute

            If Not l_rs.EOF Then

                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    ' Same offset paging as the other lists; a page of 10 at page 4 skips 30
                    ' values.
                    l_rs.Move((CType(p_strCurrentPage, Integer) - 1) * CType(p_strPageSize, Integer))
                    l_arrRs = l_rs.GetRows(CType(p_strPageSize, Integer))
                Else
                    l_arrRs = l_rs.GetRows(CType(p_strPageSize, Integer))
                End If
                l_rs.Close()
                l_rs = Nothing

                l_strBuff.Append("<usr>")

                For l_intRow = 0 To l_arrRs.GetLength(1) - 1
                    l_strBuff.Append("<row>")

                    l_strBuff.Append("<desc><![CDATA[")
                    ' The query selects a single column, so index 0 is the value.
                    l_strBuff.Append(l_arrRs.GetValue(0, l_intRow))
                    l_strBuff.Append("]]></desc>")

                    l_strBuff.Append("</row>")
                Next

                l_strBuff.Append("</usr>")
            Else
                l_rs = Nothing
            End If


            l_oCmd = Nothing

            l_oConn.Close()
            l_oConn = Nothing


            l_query_cnt = Nothing
            l_query = Nothing

            ImplLstElmntBenef = l_strBuff.ToString

        Catch e As Exception

            FreeDbContext(Nothing, l_oCmd, l_oConn, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[18006]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[18006]" + e.Message)
            End If
        Finally
            ' Finally runs after the result has already been assigned to the function name, so
            ' clearing the builders here does not change the returned string.
            l_query_cnt = Nothing
            l_query = Nothing
            l_strWhereCond = Nothing

            l_strBuff = Nothing

        End Try

    End Function
#End Region

#Region "ImplLstBenefExclu"
    ''' <summary>
    ''' Lists the BENEF rows of Entity_Name narrowed by p_strWhere, as a paged benef element with
    ''' name, label and RIB. p_strWhere is appended directly after the entity condition, so it must
    ''' be empty or start with a connector, e.g. AND BENEF.BENEF_RIB IS NOT NULL.
    ''' </summary>
    Public Function ImplLstBenefExclu(ByVal p_strCurrentPage As String,
       ByVal p_strPageSize As String,
       ByVal p_strWhere As String) As String
        Dim l_strBuff As New StringBuilder("", 1024)
        Dim l_query_cnt As New StringBuilder("", 256)
        Dim l_query As New StringBuilder("", 256)
        Dim l_oConn As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_arrRs As Array
        Dim l_intRow As Integer
        ImplLstBenefExclu = ""

        Try

            InitCommand(l_oCmd, True)
            l_oConn.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
            If Dsn_FiType = 1 Then
                l_oConn.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_oConn.Open(Dsn_Fi)
            InitConnection(l_oConn)
            l_oCmd.ActiveConnection = l_oConn

            'nombre d'elements

            l_query_cnt.Append(" SELECT COUNT(*) AS NUMELMNT FROM BENEF WHERE BENEF.VPNAME = '")
            l_query_cnt.Append(Entity_Name)
            l_query_cnt.Append("'")
            ' The same p_strWhere text narrows both the count query and the page query.
            l_query_cnt.Append(p_strWhere.ToString)

            l_query.Append(" select distinct BENEF.BENEF_NAME,BENEF.BENEF_LABEL,BENEF.BENEF_RIB from BENEF WHERE BENEF.VPNAME = '")
            l_query.Append(Entity_Name)
            l_query.Append("'")
            l_query.Append(p_strWhere.ToString)

            l_strBuff.Append(GetPagination(p_strCurrentPage, p_strPageSize, l_query_cnt.ToString, l_oCmd, ""))

            l_oCmd.CommandText = l_query.ToString
            l_query.Remove(0, l_query.Length)

            l_rs = l_oCmd.Execute

            If Not l_rs.EOF Then

                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    l_rs.Move((CType(p_strCurrentPage, Integer) - 1) * CType(p_strPageSize, Integer))
                    l_arrRs = l_rs.GetRows(CType(p_strPageSize, Integer))
                Else
                    l_arrRs = l_rs.GetRows(CType(p_strPageSize, Integer))
                End If
                l_rs.Close()
                l_rs = Nothing

                l_strBuff.Append("<benef>")

                For l_intRow = 0 To l_arrRs.GetLength(1) - 1
                    l_strBuff.Append("<row>")

                    l_strBuff.Append("<id>")
                    ' ToString on a DBNull field yields an empty string, so a null label or RIB
                    ' produces an empty CDATA section instead of failing.
                    l_strBuff.Append(l_arrRs.GetValue(0, l_intRow).ToString)
                    l_strBuff.Append("</id>")

                    l_strBuff.Append("<desc><![CDATA[")
                    l_strBuff.Append(l_arrRs.GetValue(1, l_intRow).ToString)
                    l_strBuff.Append("]]></desc>")

                    l_strBuff.Append("<rib><![CDATA[")
                    l_strBuff.Append(l_arrRs.GetValue(2, l_intRow).ToString)
                    l_strBuff.Append("]]></rib>")

                    l_strBuff.Append("</row>")
                Next

                l_strBuff.Append("</benef>")
            Else
                l_rs = Nothing
            End If


            l_oCmd = Nothing

            l_oConn.Close()
            l_oConn = Nothing

            ImplLstBenefExclu = l_strBuff.ToString

        Catch e As Exception

            ' Unlike ImplLstElmntBenef, this handler also passes the recordset, which is still set
            ' if the failure happened while reading rows.
            FreeDbContext(l_rs, l_oCmd, l_oConn, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[18007]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[18007]" + e.Message)
            End If
        Finally
            l_query_cnt = Nothing
            l_query = Nothing

            l_strBuff = Nothing

        End Try

    End Function
#End Region

End Class
