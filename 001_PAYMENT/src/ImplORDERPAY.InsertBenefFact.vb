' Copies the data of one payment transfer into temporary tables for the partial ImplORDERPAY
' class, using one caller-supplied ADODB command whose CommandText each step overwrites.
' m_ExecuteWithIdTrsVir binds the transfer id to the statement's single '?' placeholder, runs it,
' and then removes that parameter, so the command's parameter list ends as it began.
' m_GetIdCatCorresp resolves the matching correspondence category and caches one batch per
' category in three hashtables that the caller keeps across calls. m_insertBenef copies a
' beneficiary row into BENEF_TMP, and m_insertFact copies invoice rows into FACT_VIRCOM_TMP and
' writes a summary of their references onto VIR_TMP. Each method reports failure through
' RaiseComException with its own numeric tag.
Imports System.Text
Imports CONSTANTES

Partial Public Class ImplORDERPAY
    Inherits BASE
#Region "Méthodes privées"

    ''' <summary>
    ''' Shared by every statement below that has exactly one '?' placeholder. The id is appended as
    ''' the last parameter, so any parameters already on the command bind first. An options value of
    ''' -1 leaves ADO's execute options unspecified, and callers pass that when they need the
    ''' returned recordset.
    ''' </summary>
    Private Function m_ExecuteWithIdTrsVir(ByVal p_oCmd As ADODB.Command, ByVal p_strIdTrsVir As String, _
                                           ByVal p_intOptions As Integer) As ADODB.Recordset
        ' Math.Max keeps the declared parameter size at least 1 when the id is an empty string.
        Dim l_oParam As ADODB.Parameter = p_oCmd.CreateParameter("IDTRSVIR", ADODB.DataTypeEnum.adVarWChar, _
                                                                 ADODB.ParameterDirectionEnum.adParamInput, _
                                                                 Math.Max(1, Len(p_strIdTrsVir)), p_strIdTrsVir)
        p_oCmd.Parameters.Append(l_oParam)
        Try
            Return p_oCmd.Execute(, , p_intOptions)
        Finally
            ' This runs in Finally, so it also runs when Execute throws. A failed statement
            ' therefore leaves no stale IDTRSVIR parameter to bind against the next CommandText
            ' set on the shared command.
            p_oCmd.Parameters.Delete(p_oCmd.Parameters.Count - 1)
        End Try
    End Function

    ''' <summary>
    ''' Returns through p_lngIdCatCorresp the IDCATCORRESP of the first payment definition whose
    ''' category and filters match the transfer, or 0 when none match. On the first sighting of a
    ''' category it also creates that category's batch and records the batch id, transfer type and
    ''' label in the three hashtables under the same key.
    ''' </summary>
    Private Sub m_GetIdCatCorresp(ByRef p_lngIdCatCorresp As Long, ByVal p_strIdTrsVir As String, _
                                  ByRef p_oCmd As ADODB.Command, ByRef p_hashIdCatCorresp As Hashtable, _
                                  ByRef p_hashLabelCatCorresp As Hashtable, ByRef p_hashVirTypeCorresp As Hashtable)
        Dim l_strSQL As New StringBuilder("", 512)
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_lngBatchId As Long
        Dim l_enuVirType As enumVIRTYPE
        Dim l_strLabelBatchId As String = ""

        Try
            ' Reset first, so a caller that reuses the variable sees 0 for "no matching
            ' definition" and not a value left from an earlier transfer.
            p_lngIdCatCorresp = 0

            l_strSQL.Append(" SELECT ORDERPAYDEF.IDCATCORRESP FROM ORDERPAYDEF,ORDERPAYDATA WHERE ORDERPAYDEF.IDCAT = ORDERPAYDATA.IDCAT AND ORDERPAYDATA.IDTRSVIR = ?")
            ' Each CASE treats a NULL column in the definition as a wildcard. Otherwise the column
            ' must equal the transfer's value; for example, a definition with CURRENCY NULL
            ' matches every currency.
            l_strSQL.Append(" AND CASE WHEN ORDERPAYDEF.APPLICANT IS NULL THEN 1 WHEN ORDERPAYDEF.APPLICANT = ORDERPAYDATA.DONORDRE THEN 1 ELSE 0 END <> 0 ")
            l_strSQL.Append(" AND CASE WHEN ORDERPAYDEF.CURRENCY IS NULL THEN 1 WHEN ORDERPAYDEF.CURRENCY = ORDERPAYDATA.CURRENCY_AMOUNT THEN 1 ELSE 0 END <> 0 ")
            ' getBenefData is qualified with dbo only on the non-ORA path. The ORA path calls it
            ' unqualified.
            If Dsn_FiType <> enumFIType.ORA Then
                l_strSQL.Append(" AND CASE WHEN ORDERPAYDEF.BKPAYEE IS NULL THEN 1 WHEN ORDERPAYDEF.BKPAYEE = dbo.getBenefData(ORDERPAYDATA.PAYE, ORDERPAYDATA.PAYEUR, 28, 0, 0) THEN 1 ELSE 0 END <> 0 ")
            Else
                l_strSQL.Append(" AND CASE WHEN ORDERPAYDEF.BKPAYEE IS NULL THEN 1 WHEN ORDERPAYDEF.BKPAYEE = getBenefData(ORDERPAYDATA.PAYE, ORDERPAYDATA.PAYEUR, 28, 0, 0) THEN 1 ELSE 0 END <> 0 ")
            End If

            p_oCmd.CommandText = l_strSQL.ToString
            ' CommandText already holds the built string, so the builder can be cleared without
            ' affecting the command.
            l_strSQL.Remove(0, l_strSQL.Length)

            l_rs = m_ExecuteWithIdTrsVir(p_oCmd, p_strIdTrsVir, -1)

            ' Only the first returned row is read, so if several definitions match, the database's
            ' row order decides which category is used.
            If Not l_rs.EOF Then
                p_lngIdCatCorresp = CLng(l_rs.Fields("IDCATCORRESP").Value)

                ' The keyed hashtables make batch creation happen once per category. Later
                ' transfers in the same category reuse the cached batch id, type and label.
                If Not p_hashIdCatCorresp.Contains(p_lngIdCatCorresp) Then
                    Call m_CreateOpBatchId(p_oCmd, l_lngBatchId, p_lngIdCatCorresp, l_enuVirType, _
                                           l_strLabelBatchId)
                    p_hashIdCatCorresp.Add(p_lngIdCatCorresp, l_lngBatchId)
                    p_hashVirTypeCorresp.Add(p_lngIdCatCorresp, l_enuVirType)
                    p_hashLabelCatCorresp.Add(p_lngIdCatCorresp, l_strLabelBatchId)
                End If
            End If

            Call FreeDbContext(l_rs, Nothing, Nothing, 0)

            l_strSQL = Nothing
            l_strLabelBatchId = Nothing

        Catch ex As Exception
            l_strSQL = Nothing
            l_strLabelBatchId = Nothing
            Call FreeDbContext(l_rs, Nothing, Nothing, 0)

            ' WriteStackTrace is a shared flag. Only the first error raised while it is False
            ' carries the stack trace, inside HTML comment markers, and later errors carry just
            ' the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                Call RaiseComException("[16028]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Call RaiseComException("[16028]" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the first BENEF row whose VPNAME equals the current entity and whose BENEF_NAME
    ''' equals the payee into BENEF_TMP, tagged with the transfer id. If no row matches, nothing is
    ''' inserted.
    ''' </summary>
    Private Sub m_insertBenef(ByVal p_oCmd As ADODB.Command, _
                              ByVal p_strIdTrsVir As String, _
                              ByVal p_strPaye As String)

        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_strSQL As New StringBuilder("", 512)
        Dim l_strValue As String
        Dim l_hashFieldValue As New Hashtable(128)
        Dim l_hashFieldType As New Hashtable(128)
        Dim l_enumDico As IDictionaryEnumerator = Nothing
        Dim l_strFields As New StringBuilder("", 4096)
        Dim l_strValues As New StringBuilder("", 4096)

        Try

            ' Both values are built into the SQL text, with single quotes doubled. Only BENEF_NAME
            ' uses an N'' Unicode literal.
            l_strSQL.Append("SELECT * FROM BENEF WHERE VPNAME = '")
            l_strSQL.Append(Entity_Name.Replace("'", "''"))
            l_strSQL.Append("'")
            l_strSQL.Append(" AND BENEF_NAME = N'")
            l_strSQL.Append(p_strPaye.Replace("'", "''"))
            l_strSQL.Append("'")

            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)

            l_rs = p_oCmd.Execute()

            If Not l_rs.EOF Then

                Call SetDataToHash(l_hashFieldValue, l_hashFieldType, l_rs, 1)

                l_enumDico = l_hashFieldValue.GetEnumerator

                ' Column names and values come from one pass over the same hashtable, so position
                ' n in the field list always lines up with position n in the value list, whatever
                ' order the enumeration uses.
                While l_enumDico.MoveNext

                    l_strValue = ""

                    If l_strFields.Length = 0 Then
                        l_strFields.Append(l_enumDico.Key.ToString)
                    Else
                        l_strFields.Append(",")
                        l_strFields.Append(l_enumDico.Key.ToString)
                    End If

                    l_strValue = l_enumDico.Value.ToString

                    ' The text left in l_strValue after FormatValue, which is given the column's
                    ' type, goes verbatim into the VALUES list.
                    Call FormatValue(l_strValue, l_hashFieldType.Item(l_enumDico.Key.ToString).ToString)

                    If l_strValues.Length = 0 Then
                        l_strValues.Append(l_strValue.ToString)
                    Else
                        l_strValues.Append(",")
                        l_strValues.Append(l_strValue.ToString)
                    End If

                End While

                l_strSQL.Append(" INSERT INTO BENEF_TMP (IDTRSVIR,")
                l_strSQL.Append(l_strFields.ToString)
                ' IDTRSVIR is placed first and bound through the '?' to the target transfer id,
                ' ahead of the copied BENEF columns.
                l_strSQL.Append(") VALUES (?,")
                l_strSQL.Append(l_strValues)
                l_strSQL.Append(")")

                p_oCmd.CommandText = l_strSQL.ToString
                m_ExecuteWithIdTrsVir(p_oCmd, p_strIdTrsVir, ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            End If

            Call FreeDbContext(l_rs, Nothing, Nothing, 0)

            l_strFields = Nothing
            l_strValues = Nothing
            l_hashFieldValue = Nothing
            l_hashFieldType = Nothing
            l_strSQL = Nothing

        Catch ex As Exception
            l_strFields = Nothing
            l_strValues = Nothing
            l_hashFieldValue = Nothing
            l_hashFieldType = Nothing
            l_strSQL = Nothing
            Call FreeDbContext(l_rs, Nothing, Nothing, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                Call RaiseComException("[16030]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Call RaiseComException("[16030]" & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads invoice rows stored under the source operation l_strIdTrsOp and inserts each one into
    ''' FACT_VIRCOM_TMP under the target transfer p_strIdTrsVir. Along the way it collects their
    ''' REFINTERNE values into INVOICEDETAIL on VIR_TMP.
    ''' </summary>
    Private Sub m_insertFact(ByVal p_oCmd As ADODB.Command, ByVal p_strIdTrsVir As String, ByVal l_strIdTrsOp As String)

        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_strSQL As New StringBuilder("", 512)
        Dim l_strValue As String
        Dim l_hashFieldValue As New Hashtable(128)
        Dim l_hashFieldType As New Hashtable(128)
        Dim l_enumDico As IDictionaryEnumerator = Nothing
        Dim l_strFields As New StringBuilder("", 4096)
        Dim l_strValues As New StringBuilder("", 4096)
        Dim l_intIndex As Integer
        Dim l_strInvoiceDetail As New StringBuilder("", 140)

        Try

            l_strSQL.Append("SELECT * FROM ORDERPAYFACT WHERE IDTRSVIR = ?")

            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)

            ' The source operation id, not the target transfer id, fills the '?' of this SELECT.
            l_rs = m_ExecuteWithIdTrsVir(p_oCmd, l_strIdTrsOp, -1)

            l_intIndex = 1
            While Not l_rs.EOF

                Call SetDataToHash(l_hashFieldValue, l_hashFieldType, l_rs, l_intIndex)

                l_enumDico = l_hashFieldValue.GetEnumerator

                While l_enumDico.MoveNext

                    l_strValue = ""

                    ' The column list is built only from the first row and reused for every later
                    ' insert, while the values are rebuilt for each row.
                    If l_intIndex = 1 Then
                        If l_strFields.Length = 0 Then
                            l_strFields.Append(l_enumDico.Key.ToString)
                        Else
                            l_strFields.Append(",")
                            l_strFields.Append(l_enumDico.Key.ToString)
                        End If
                    End If

                    ' These are exact-case name matches. IDTRSVIR becomes a '?' bound to the
                    ' target transfer, and VPNAME and VUNAME are replaced by the current entity
                    ' and user, so copied rows are re-owned and do not keep the source values.
                    If String.Compare(l_enumDico.Key.ToString, "IDTRSVIR") = 0 Then

                        l_strValue = "?"

                    ElseIf String.Compare(l_enumDico.Key.ToString, "VPNAME") = 0 Then

                        l_strValue = Entity_Name
                        Call FormatValue(l_strValue, l_hashFieldType.Item(l_enumDico.Key.ToString).ToString)

                    ElseIf String.Compare(l_enumDico.Key.ToString, "VUNAME") = 0 Then

                        l_strValue = User_Name
                        Call FormatValue(l_strValue, l_hashFieldType.Item(l_enumDico.Key.ToString).ToString)

                    Else

                        l_strValue = l_enumDico.Value.ToString

                        Call FormatValue(l_strValue, l_hashFieldType.Item(l_enumDico.Key.ToString).ToString)

                    End If

                    If l_strValues.Length = 0 Then
                        l_strValues.Append(l_strValue.ToString)
                    Else
                        l_strValues.Append(",")
                        l_strValues.Append(l_strValue.ToString)
                    End If

                End While

                ' REFINTERNE values are joined with '/' only while the total stays under 140
                ' characters. For example, at length 130 an 8-character reference gives
                ' 130+8+1=139 and is appended, but a 9-character one gives 140 and is skipped. A
                ' skipped reference does not stop a shorter later one from being appended, and the
                ' first reference is taken whatever its length.
                If l_strInvoiceDetail.Length = 0 Then
                    l_strInvoiceDetail.Append(l_hashFieldValue.Item("REFINTERNE"))
                ElseIf (l_strInvoiceDetail.Length + l_hashFieldValue.Item("REFINTERNE").ToString.Length + 1) < 140 Then
                    l_strInvoiceDetail.Append("/")
                    l_strInvoiceDetail.Append(l_hashFieldValue.Item("REFINTERNE"))
                End If

                l_strSQL.Append(" INSERT INTO FACT_VIRCOM_TMP (")
                l_strSQL.Append(l_strFields.ToString)
                l_strSQL.Append(") VALUES (")
                l_strSQL.Append(l_strValues)
                l_strSQL.Append(")")

                p_oCmd.CommandText = l_strSQL.ToString
                m_ExecuteWithIdTrsVir(p_oCmd, p_strIdTrsVir, ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' The SQL and the values are cleared after each row, so every insert starts empty
                ' while keeping the column list from the first row.
                l_strSQL.Remove(0, l_strSQL.Length)

                l_strValues.Remove(0, l_strValues.Length)

                l_rs.MoveNext()

                l_intIndex = l_intIndex + 1

            End While

            ' l_intIndex above 1 means at least one invoice row was copied. With no rows, VIR_TMP
            ' is left untouched.
            If l_intIndex > 1 Then

                l_strSQL.Append(" UPDATE VIR_TMP SET INVOICEDETAIL = N'")
                l_strSQL.Append(l_strInvoiceDetail.ToString.Replace("'", "''"))
                l_strSQL.Append("' WHERE IDTRSVIR = ?")

                p_oCmd.CommandText = l_strSQL.ToString
                m_ExecuteWithIdTrsVir(p_oCmd, p_strIdTrsVir, ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            End If

            l_strFields = Nothing
            l_strValues = Nothing
            l_hashFieldValue = Nothing
            l_hashFieldType = Nothing
            l_strSQL = Nothing

            Call FreeDbContext(l_rs, Nothing, Nothing, 0)

        Catch ex As Exception
            l_strFields = Nothing
            l_strValues = Nothing
            l_hashFieldValue = Nothing
            l_hashFieldType = Nothing
            l_strSQL = Nothing
            Call FreeDbContext(l_rs, Nothing, Nothing, 0)
            ' The same shared WriteStackTrace flag as the other methods, so a stack trace is
            ' attached only if none has been written yet.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                Call RaiseComException("[16031]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Call RaiseComException("[16031]" & ex.Message)
            End If
        End Try

    End Sub

#End Region

End Class
