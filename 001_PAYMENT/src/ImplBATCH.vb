Imports System.Text
Imports ADODB

''' <summary>
''' Batch lists: a generic paged list over a caller's query, the entity's batches (PAYBATCH, reached
''' through the transfers VIR or, for type 7, the payment orders ORDERPAYDATA of the entity) and
''' the status history of one batch (STATUS_PAYBATCH).
''' </summary>
Public Class ImplBATCH
    Inherits BASE

#Region "Generic list"
    ''' <summary>
    ''' Pages through the rows of the caller's query p_strSQL: title and help, the pagination, the
    ''' column names, then one &lt;row&gt; per record with one &lt;c&gt; per column.
    ''' </summary>
    Public Function ImplList(ByVal p_strTitle As String, ByVal p_strHelp As String, ByVal p_strSQL As String, _
                             ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
        Dim l_strXml As New StringBuilder("", 4096)
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = Nothing
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_arrLst As System.Array
        Dim i, j As Integer

        ImplList = ""

        Try
            ' An empty page size falls back to 20, and that same value drives the count in the
            ' pagination and the number of rows read by GetRows.
            If String.IsNullOrEmpty(p_strPageSize) Then p_strPageSize = "20"

            ' A client-side cursor gives a scrollable recordset, so Move can skip whole pages
            ' before the rows are read.
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            ' For connection type 1 the reads are read-uncommitted, so the list does not wait on
            ' uncommitted writes.
            If Dsn_FiType = 1 Then
                l_oCnx.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)
            ' The command starts with empty text because GetPagination runs the count query
            ' through it first; CommandText is only set to the list query afterwards.
            l_oCmd = m_NewCmd(l_oCnx, "")

            l_strXml.Append("<title><![CDATA[" & p_strTitle & "]]></title>")
            l_strXml.Append("<help><![CDATA[" & p_strHelp & "]]></help>")
            ' The count wraps the caller's query as the derived table LST, so p_strSQL must be
            ' valid as a subquery and is counted over exactly the rows listed below.
            l_strXml.Append(GetPagination(p_strCurrentPage, p_strPageSize, "SELECT COUNT(*) AS NUMELMNT FROM (" & p_strSQL & ") LST", l_oCmd, ""))

            l_oCmd.CommandText = p_strSQL
            l_oRs = l_oCmd.Execute()

            l_strXml.Append("<lst>")
            l_strXml.Append("<cols>")
            ' Column names are taken from the recordset in query order, so each <c> header lines
            ' up with the values in every row.
            For j = 0 To l_oRs.Fields.Count - 1
                l_strXml.Append("<c>" & l_oRs.Fields(j).Name & "</c>")
            Next
            l_strXml.Append("</cols>")
            ' This skips (page - 1) * size rows. With page 3 and size 20, 40 rows are skipped and
            ' the list starts at the 41st. An empty page starts at the first row, and moving past
            ' the end leaves EOF, giving an empty list.
            If Not String.IsNullOrEmpty(p_strCurrentPage) AndAlso Not l_oRs.EOF Then
                l_oRs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
            End If
            If Not l_oRs.EOF Then
                ' GetRows reads at most one page from the current row into an array indexed
                ' (field, row). With 45 rows, page 3 of size 20 yields 5 rows.
                l_arrLst = l_oRs.GetRows(CInt(p_strPageSize))
                For i = 0 To l_arrLst.GetLength(1) - 1
                    l_strXml.Append("<row>")
                    For j = 0 To l_arrLst.GetLength(0) - 1
                        ' Null values become empty text inside the CDATA section.
                        l_strXml.Append("<c><![CDATA[" & l_arrLst.GetValue(j, i).ToString() & "]]></c>")
                    Next
                    l_strXml.Append("</row>")
                Next
            End If
            l_strXml.Append("</lst>")

            FreeDbContext(l_oRs, l_oCmd, l_oCnx)
            ImplList = l_strXml.ToString()

        Catch ex As Exception
            FreeDbContext(l_oRs, l_oCmd, l_oCnx)
            ' Only the first error carries the stack trace, in an XML comment. Once the flag is
            ' set, later errors send the message alone, all under code 22000.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[22000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[22000]" & ex.Message)
            End If
        Finally
            l_strXml = Nothing
        End Try
    End Function
#End Region

#Region "Batch history"
    ''' <summary>
    ''' Pages through the entity's batches, newest first. p_strType limits them to the batches holding
    ''' transfers of that type (7: payment orders); p_strWhere is an extra " AND ..." condition on
    ''' PAYBATCH.
    ''' </summary>
    Public Function ImplHstList(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, _
                                ByVal p_strType As String, ByVal p_strWhere As String) As String
        Dim l_strXml As New StringBuilder("", 4096)
        Dim l_strFrom As New StringBuilder("", 1024)
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_arrValues() As Object

        ImplHstList = ""

        Try
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            If Dsn_FiType = 1 Then
                l_oCnx.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)

            ' One FROM clause feeds both the count and the list query, so the total and the pages
            ' always cover the same batches.
            l_strFrom.Append(" FROM PAYBATCH WHERE PAYBATCH.IDBATCH IN (SELECT VIR.IDBATCH FROM ")
            ' ORDERPAYDATA is aliased VIR so the rest of the subquery text works for either table.
            If String.Compare(p_strType, "7") = 0 Then
                l_strFrom.Append("ORDERPAYDATA VIR")
            Else
                l_strFrom.Append("VIR")
            End If
            l_strFrom.Append(" WHERE VIR.VPNAME = ?")
            ' The parameter array matches the placeholders: one value when no type is given, two
            ' otherwise. A non-numeric type fails in Long.Parse and is reported as 22001.
            If String.IsNullOrEmpty(p_strType) Then
                l_arrValues = New Object() {Entity_Name}
            Else
                l_strFrom.Append(" AND VIR.VIR_TYPE = ?")
                l_arrValues = New Object() {Entity_Name, Long.Parse(p_strType)}
            End If
            l_strFrom.Append(")")
            ' p_strWhere is appended after the closing parenthesis, so it filters PAYBATCH and
            ' must start with " AND".
            l_strFrom.Append(p_strWhere)

            ' The output names are given in the same order as the selected columns. Sorting on
            ' IDBATCH descending puts the highest id first.
            m_PagedList(l_strXml, l_oCnx, p_strCurrentPage, p_strPageSize, _
                        "SELECT COUNT(*) AS NUMELMNT" & l_strFrom.ToString(), _
                        "SELECT PAYBATCH.IDBATCH,PAYBATCH.APP_ORI,PAYBATCH.APP_DESC,PAYBATCH.FILENAME,PAYBATCH.REC_DATE,PAYBATCH.VUNAME,PAYBATCH.IMPTYPE,PAYBATCH.IMPLEVEL,PAYBATCH.STATUS" & _
                        l_strFrom.ToString() & " ORDER BY PAYBATCH.IDBATCH DESC", _
                        "lsthstbatch", New String() {"idbatch", "!app_ori", "!desc", "!filename", "@rec_date", "vuname", "imptype", "implevel", "status"}, l_arrValues)

            ' Only the connection is owned here; m_PagedList receives it and the queries.
            FreeDbContext(Nothing, Nothing, l_oCnx)
            ImplHstList = l_strXml.ToString()

        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[22001]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[22001]" & ex.Message)
            End If
        Finally
            l_strXml = Nothing
            l_strFrom = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The status history of one batch of the entity, newest first. An id that is not a number is
    ''' refused; a batch of another entity gives an empty list.
    ''' </summary>
    Public Function ImplHstViewList(ByVal p_strIdBatch As String) As String
        Dim l_strXml As New StringBuilder("", 2048)
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = Nothing
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_lngIdBatch As Long

        ImplHstViewList = ""

        Try
            ' The id is parsed before any connection is opened, so a non-numeric id fails early
            ' with code 22002.
            l_lngIdBatch = Long.Parse(p_strIdBatch)

            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            If Dsn_FiType = 1 Then
                l_oCnx.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)

            ' The placeholders are bound in order: the batch id, then the entity name for each
            ' EXISTS. A batch that belongs to the entity through either VIR or ORDERPAYDATA
            ' qualifies; any other batch returns no rows.
            l_oCmd = m_NewCmd(l_oCnx, "SELECT STATUS_PAYBATCH.IDBATCH,STATUS_PAYBATCH.STATUS,STATUS_PAYBATCH.STATUS_DATE,STATUS_PAYBATCH.STATUS_VUNAME,STATUS_PAYBATCH.STATUS_FULLVUNAME" & _
                              " FROM STATUS_PAYBATCH WHERE STATUS_PAYBATCH.IDBATCH = ?" & _
                              " AND (EXISTS (SELECT 1 FROM VIR WHERE VIR.IDBATCH = STATUS_PAYBATCH.IDBATCH AND VIR.VPNAME = ?)" & _
                              " OR EXISTS (SELECT 1 FROM ORDERPAYDATA WHERE ORDERPAYDATA.IDBATCH = STATUS_PAYBATCH.IDBATCH AND ORDERPAYDATA.VPNAME = ?))" & _
                              " ORDER BY STATUS_PAYBATCH.STATUS_DATE DESC", _
                              l_lngIdBatch, Entity_Name, Entity_Name)
            l_oRs = l_oCmd.Execute()

            ' The element always carries the parsed id, even when no status rows follow.
            l_strXml.Append("<sbatch i=""" & l_lngIdBatch.ToString() & """>")
            While Not l_oRs.EOF
                l_strXml.Append("<item>")
                l_strXml.Append("<sd>" & m_FormatDate(l_oRs.Fields("STATUS_DATE").Value, True) & "</sd>")
                l_strXml.Append("<s>" & l_oRs.Fields("STATUS").Value.ToString() & "</s>")
                l_strXml.Append("<su>" & l_oRs.Fields("STATUS_VUNAME").Value.ToString() & "</su>")
                ' Only the full user name is wrapped in CDATA; the other values are written as
                ' plain text.
                l_strXml.Append("<sf><![CDATA[" & l_oRs.Fields("STATUS_FULLVUNAME").Value.ToString() & "]]></sf>")
                l_strXml.Append("</item>")
                l_oRs.MoveNext()
            End While
            l_strXml.Append("</sbatch>")

            FreeDbContext(l_oRs, l_oCmd, l_oCnx)
            ImplHstViewList = l_strXml.ToString()

        Catch ex As Exception
            FreeDbContext(l_oRs, l_oCmd, l_oCnx)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[22002]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[22002]" & ex.Message)
            End If
        Finally
            l_strXml = Nothing
        End Try
    End Function
#End Region

End Class
