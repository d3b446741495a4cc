' Writes one imported beneficiary, held as a Hashtable mapping column names to values, into the
' BENEF table through the caller's ADODB Command, then maintains its group membership and its
' BENEFFIACCESS rows. RecordBenef runs m_CtrlBenef first and calls m_ImpBenefInDatabase only when
' that check succeeds, passing on the mode and the previous account value as they stand after the
' check. m_ImpBenefInDatabase chooses the columns to write from class members (the m_iCanUpdate
' and m_iCanCreate flags, CP_Type, CP_Name, Entity_Name), builds each SQL statement as text in one
' reused StringBuilder and executes it at once, so statements run in the order written. It edits
' the Hashtable in place (VALIDTIERS, STATUS_ACTION, IDMANDAT, SOURCE) and increments the creation
' or modification counter passed by reference. Errors become COM exceptions, and the shared
' WriteStackTrace member limits the stack trace to the first error raised.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Text

Partial Public Class ImplIMP
    Inherits BASE


    '-- Function performing the beneficiary database insert or update
    Private Function m_ImpBenefInDatabase(ByRef p_oHashBenefValue As Collections.Hashtable, ByRef p_hwdRptRejectFile As IO.StreamWriter,
            ByVal p_intI As Integer, ByRef p_oCmd As Command, ByVal p_iMode As Integer, ByRef p_oHashBenefType As Collections.Hashtable, ByRef p_iNbOfCrea As Integer, ByRef p_iNbOfMod As Integer, ByVal p_strOldCpte As String) As Boolean

        ' On the update path sbFields holds "COL=value" pairs. On the insert path it holds a bare
        ' column list, and sbValues is filled in step with it so that the nth column matches the
        ' nth value.
        Dim sbFields As New StringBuilder("", 2048) '22227
        Dim sbValues As New StringBuilder("", 2048) '22227
        Dim sFieldValue As String = "" '22227
        Dim ienuBenefInfo As Collections.IDictionaryEnumerator = Nothing '22227
        ' One builder serves every statement, so each CommandText assignment must be followed by
        ' clearing it, or the next statement would be appended to the previous text.
        Dim sbQuery As New StringBuilder("", 4096)
        Dim rsTemp As Recordset = Nothing
        ' These are read from BENEFFICREA only when a non-central row is created with
        ' m_iCanCreateBenefFromMdtheque = 0. Elsewhere they keep the Integer default 0, which
        ' later sends a mode 1 non-central creation to the CP_Name-wide access branch.
        Dim iBenefStatus As Integer
        Dim iBenefAccess As Integer
        Dim bCentralDb As Boolean = False '60229
        Dim bRet As Boolean = False

        Try

            ' bCentralDb is True when CP_Type is 1, or when LOCAL_OR_CENTRAL is empty or exactly
            ' "LOCAL" (case-sensitive). OrElse short-circuits, so the key is read only when
            ' CP_Type is not 1. A missing key then yields Nothing, and ToString throws into the
            ' Catch as error 14006. Values such as "GLOBAL" leave bCentralDb False.
            If CP_Type = 1 OrElse String.IsNullOrEmpty(p_oHashBenefValue.Item("LOCAL_OR_CENTRAL").ToString()) OrElse String.Compare(p_oHashBenefValue.Item("LOCAL_OR_CENTRAL").ToString(), "LOCAL") = 0 Then
                bCentralDb = True
            End If

            ' Mode 2 updates an existing BENEF row; every other mode value takes the create path
            ' below. Mode 1 is also tested later for the group and access steps.
            If p_iMode = 2 Then

                '10629 28/07/08
                If m_iCanUpdateBenefFromMdtheque = 2 OrElse m_iCanUpdateBenefFromMdtheque = 1 Then
                    ' With either Mdtheque update flag set, IDMANDAT is refreshed before the
                    ' enumeration so the new id can enter the SET list. It is blanked again once
                    ' the UPDATE has run.
                    p_oHashBenefValue.Item("IDMANDAT") = m_GetMtecMdteId(p_oHashBenefValue, p_oCmd)
                End If

                'Change account number with validation rule on bank account change
                'reset account to 0 then not validated by bank.
                If m_GetModeStrict(p_oCmd) AndAlso String.Compare(p_strOldCpte, p_oHashBenefValue.Item("BENEF_RIB").ToString()) <> 0 Then
                    ' AndAlso evaluates m_GetModeStrict first, so the account comparison happens
                    ' only in strict mode. p_strOldCpte is the previous account value handed over
                    ' by RecordBenef; any difference from the incoming BENEF_RIB resets
                    ' validation.
                    p_oHashBenefValue.Item("VALIDTIERS") = "0"
                End If
                ' STATUS_ACTION "3" marks an update. This key is accepted by every column
                ' selection below and is non-empty, so the filtering never leaves the SET list
                ' without at least this assignment.
                p_oHashBenefValue.Item("STATUS_ACTION") = "3"
                ' Hashtable enumeration order is unspecified, so the order of assignments in the
                ' SET list can vary. That has no effect on an UPDATE.
                ienuBenefInfo = p_oHashBenefValue.GetEnumerator

                While ienuBenefInfo.MoveNext = True

                    ' Flag 2 accepts only the account, validation, bank country, status name,
                    ' type, action and mandate keys. Empty values are skipped here and in the
                    ' other update selections, so an empty string leaves the stored column
                    ' unchanged instead of blanking it.
                    If m_iCanUpdateBenefFromMdtheque = 2 Then
                        If String.Compare(ienuBenefInfo.Key.ToString, "BENEF_RIB") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "VALIDTIERS") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_BANK_COUNTRY") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "STATUS_VUNAME") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "STATUS_FULLVUNAME") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "TYPE") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_RIB_TYPE") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "STATUS_ACTION") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "IDMANDAT") = 0 Then
                            sFieldValue = ienuBenefInfo.Value.ToString
                            If Not String.IsNullOrEmpty(sFieldValue) Then
                                ' The formatted value is spliced into the SQL with no further
                                ' quoting, so the code relies on FormatValue to shape it for the
                                ' type found under the same key in p_oHashBenefType. A key missing
                                ' from that table returns Nothing, and ToString throws.
                                FormatValue(sFieldValue, p_oHashBenefType.Item(ienuBenefInfo.Key.ToString).ToString)
                                ' The first pair is written without a separator and later pairs
                                ' with a leading comma. Example: under flag 2, entries
                                ' BENEF_RIB="123", TYPE="" and BENEF_TOWN="X" give BENEF_RIB and
                                ' STATUS_ACTION assignments (plus any other accepted non-empty
                                ' keys). TYPE is dropped as empty and BENEF_TOWN as not accepted.
                                If sbFields.Length = 0 Then
                                    sbFields.Append(ienuBenefInfo.Key.ToString)
                                    sbFields.Append("=")
                                    sbFields.Append(sFieldValue)
                                Else
                                    sbFields.Append(",")
                                    sbFields.Append(ienuBenefInfo.Key.ToString)
                                    sbFields.Append("=")
                                    sbFields.Append(sFieldValue)
                                End If
                            End If
                        End If
                    ElseIf m_iCanUpdateBenefFromMdtheque = 1 Then
                        ' Flag 1 accepts the flag 2 keys plus BENEF_BIC_CODE and the address, post
                        ' code, town and country columns.
                        If String.Compare(ienuBenefInfo.Key.ToString, "BENEF_RIB") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "VALIDTIERS") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_BIC_CODE") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_BANK_COUNTRY") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "STATUS_VUNAME") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "STATUS_FULLVUNAME") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "STATUS_ACTION") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_ADDRESS") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_POST_CODE") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_TOWN") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "TYPE") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_RIB_TYPE") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_COUNTRY") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "IDMANDAT") = 0 Then
                            sFieldValue = ienuBenefInfo.Value.ToString
                            If Not String.IsNullOrEmpty(sFieldValue) Then
                                FormatValue(sFieldValue, p_oHashBenefType.Item(ienuBenefInfo.Key.ToString).ToString)
                                If sbFields.Length = 0 Then
                                    sbFields.Append(ienuBenefInfo.Key.ToString)
                                    sbFields.Append("=")
                                    sbFields.Append(sFieldValue)
                                Else
                                    sbFields.Append(",")
                                    sbFields.Append(ienuBenefInfo.Key.ToString)
                                    sbFields.Append("=")
                                    sbFields.Append(sFieldValue)
                                End If
                            End If
                        End If
                    Else
                        ' When neither Mdtheque flag is 1 or 2 and m_iCanUpdateBenefFromRCD is 1,
                        ' a fixed list applies. Unlike the Mdtheque lists, it includes BENEF_LABEL
                        ' and omits TYPE, IDMANDAT and the postal columns.
                        If m_iCanUpdateBenefFromRCD = 1 Then
                            'caution: important the declare order because of change to put here
                            'the BENEF_LABEL see below...
                            If String.Compare(ienuBenefInfo.Key.ToString, "BENEF_RIB") = 0 OrElse _
                            String.Compare(ienuBenefInfo.Key.ToString, "VALIDTIERS") = 0 OrElse _
                            String.Compare(ienuBenefInfo.Key.ToString, "BENEF_BIC_CODE") = 0 OrElse _
                            String.Compare(ienuBenefInfo.Key.ToString, "BENEF_BANK_COUNTRY") = 0 OrElse _
                            String.Compare(ienuBenefInfo.Key.ToString, "STATUS_VUNAME") = 0 OrElse _
                            String.Compare(ienuBenefInfo.Key.ToString, "STATUS_FULLVUNAME") = 0 OrElse _
                            String.Compare(ienuBenefInfo.Key.ToString, "STATUS_ACTION") = 0 OrElse _
                            String.Compare(ienuBenefInfo.Key.ToString, "BENEF_RIB_TYPE") = 0 OrElse _
                            String.Compare(ienuBenefInfo.Key.ToString, "BENEF_LABEL") = 0 Then
                                sFieldValue = ienuBenefInfo.Value.ToString
                                If Not String.IsNullOrEmpty(sFieldValue) Then
                                    FormatValue(sFieldValue, p_oHashBenefType.Item(ienuBenefInfo.Key.ToString).ToString)
                                    If sbFields.Length = 0 Then
                                        sbFields.Append(ienuBenefInfo.Key.ToString)
                                        sbFields.Append("=")
                                        sbFields.Append(sFieldValue)
                                    Else
                                        sbFields.Append(",")
                                        sbFields.Append(ienuBenefInfo.Key.ToString)
                                        sbFields.Append("=")
                                        sbFields.Append(sFieldValue)
                                    End If
                                End If
                            End If
                        Else
                            ' Otherwise every key is written except these six. BENEF_NAME and
                            ' VPNAME identify the row in the WHERE clause. BENEFICIARY_GROUP and
                            ' AVAILABLE_FOR drive the group and access steps after the write.
                            ' LOCAL_OR_CENTRAL only chose bCentralDb, and IBAN_KEY is also left
                            ' out.
                            If String.Compare(ienuBenefInfo.Key.ToString, "BENEFICIARY_GROUP") = 0 Then
                                Continue While
                            End If
                            If String.Compare(ienuBenefInfo.Key.ToString, "BENEF_NAME") = 0 Then
                                Continue While
                            End If
                            If String.Compare(ienuBenefInfo.Key.ToString, "IBAN_KEY") = 0 Then '9841
                                Continue While
                            End If
                            If String.Compare(ienuBenefInfo.Key.ToString, "AVAILABLE_FOR") = 0 Then '12212
                                Continue While
                            End If
                            If String.Compare(ienuBenefInfo.Key.ToString, "LOCAL_OR_CENTRAL") = 0 Then '60229
                                Continue While
                            End If
                            If String.Compare(ienuBenefInfo.Key.ToString, "VPNAME") = 0 Then
                                Continue While
                            End If
                            sFieldValue = ienuBenefInfo.Value.ToString
                            If Not String.IsNullOrEmpty(sFieldValue) Then
                                FormatValue(sFieldValue, p_oHashBenefType.Item(ienuBenefInfo.Key.ToString).ToString)
                                If sbFields.Length = 0 Then
                                    sbFields.Append(ienuBenefInfo.Key.ToString)
                                    sbFields.Append("=")
                                    sbFields.Append(sFieldValue)
                                Else
                                    sbFields.Append(",")
                                    sbFields.Append(ienuBenefInfo.Key.ToString)
                                    sbFields.Append("=")
                                    sbFields.Append(sFieldValue)
                                End If
                            End If
                        End If
                    End If
                End While
                'BENEF_LABEL update in GO80 12437 : in the Dict we update the VPNAME --> so change the
                'condition of the update query for VPNAME and ajoute BENEF_LABE in the where union.
                If bCentralDb Then '60229
                    ' Central rows are matched on BENEF_NAME as an N'' Unicode literal and on the
                    ' hashtable VPNAME. Doubling single quotes keeps a name containing an
                    ' apostrophe inside its literal.
                    sbQuery.Append(" UPDATE BENEF SET ")
                    sbQuery.Append(sbFields.ToString)
                    sbQuery.Append(" WHERE BENEF_NAME = N'")
                    sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''"))
                    sbQuery.Append("' AND VPNAME = '")
                    sbQuery.Append(p_oHashBenefValue.Item("VPNAME").ToString.Replace("'", "''"))
                    sbQuery.Append("'")
                Else
                    ' A non-central row marked GLOBAL is matched where VPNAMEORI holds the
                    ' hashtable VPNAME and VPNAME holds CP_Name. This is the same column pair the
                    ' non-central INSERT below fills.
                    If String.Compare(p_oHashBenefValue.Item("LOCAL_OR_CENTRAL").ToString(), "GLOBAL") = 0 Then
                        sbQuery.Append(" UPDATE BENEF SET ")
                        sbQuery.Append(sbFields.ToString)
                        sbQuery.Append(" WHERE BENEF_NAME = N'")
                        sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''"))
                        sbQuery.Append("' AND VPNAMEORI = '")
                        sbQuery.Append(p_oHashBenefValue.Item("VPNAME").ToString.Replace("'", "''"))
                        sbQuery.Append("' AND VPNAME = '")
                        sbQuery.Append(CP_Name)
                        sbQuery.Append("'")
                    End If
                End If

                ' CommandText takes its copy before the builder is cleared. p_iNbOfMod is bumped
                ' only after Execute returns, so a failing statement throws first and leaves the
                ' count unchanged. It counts one per statement, not per affected row.
                p_oCmd.CommandText = sbQuery.ToString
                sbQuery.Remove(0, sbQuery.Length)
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                p_iNbOfMod += 1
                ' The Hashtable is altered in place, so after this the caller sees an empty
                ' IDMANDAT rather than the id fetched for the update.
                If m_iCanUpdateBenefFromMdtheque = 2 OrElse m_iCanUpdateBenefFromMdtheque = 1 Then
                    p_oHashBenefValue.Item("IDMANDAT") = ""
                End If

            Else
                ' For creation with m_iCanCreateBenefFromMdtheque = 0, the initial VALIDTIERS on
                ' the central side follows m_GetGestRule: rule 1 gives "0", any other rule gives
                ' "1". The non-central side uses the STATUSBENEF setting stored for the VPNAME in
                ' BENEFFICREA.
                If m_iCanCreateBenefFromMdtheque = 0 Then
                    If bCentralDb Then
                        If Me.m_GetGestRule(p_oCmd) = 1 Then
                            'set new account to not validate by bank.
                            p_oHashBenefValue.Item("VALIDTIERS") = "0"
                        Else
                            p_oHashBenefValue.Item("VALIDTIERS") = "1"
                        End If
                    Else
                        ' Only the first returned row is read; any further rows for the same
                        ' VPNAME are ignored.
                        sbQuery.Append("SELECT STATUSBENEF,ACCESSBENEF FROM BENEFFICREA WHERE VPNAME = '")
                        sbQuery.Append(p_oHashBenefValue.Item("VPNAME").ToString.Replace("'", "''"))
                        sbQuery.Append("'")
                        p_oCmd.CommandText = sbQuery.ToString
                        sbQuery.Remove(0, sbQuery.Length)
                        rsTemp = p_oCmd.Execute(, , CommandTypeEnum.adCmdUnspecified)
                        ' With no BENEFFICREA row both settings fall back to 0. That gives
                        ' VALIDTIERS "0" here and, in mode 1, the CP_Name-wide access grant
                        ' further down. CInt on a DBNull field throws and ends the method through
                        ' the Catch.
                        If rsTemp.EOF Then
                            iBenefStatus = 0
                            iBenefAccess = 0
                        Else
                            iBenefStatus = CInt(rsTemp.Fields.Item("STATUSBENEF").Value)
                            iBenefAccess = CInt(rsTemp.Fields.Item("ACCESSBENEF").Value)
                        End If
                        ' The recordset is released as soon as both values are read, before rsTemp
                        ' is reused by the group step.
                        FreeDbContext(rsTemp, Nothing, Nothing, 0)
                        If iBenefStatus = 0 Then
                            p_oHashBenefValue.Item("VALIDTIERS") = "0"
                        Else
                            p_oHashBenefValue.Item("VALIDTIERS") = "1"
                        End If
                    End If
                Else
                    '10629 28/07/08
                    If m_GetGestRule(p_oCmd) = 1 Then
                        ' Under gest rule 1, a Mdtheque creation starts validated only when
                        ' m_iCreateBenefValidFromMdtheque is 1. Any other gest rule makes it
                        ' validated outright.
                        If m_iCreateBenefValidFromMdtheque = 1 Then
                            p_oHashBenefValue.Item("VALIDTIERS") = "1"
                        Else
                            p_oHashBenefValue.Item("VALIDTIERS") = "0"
                        End If
                    Else
                        p_oHashBenefValue.Item("VALIDTIERS") = "1"
                    End If
                    ' SOURCE and IDMANDAT are set for Mdtheque-created rows. With flag 1 only
                    ' SOURCE is in the accepted column list below; any other nonzero flag takes
                    ' the exclusion branch, which writes both.
                    p_oHashBenefValue.Item("SOURCE") = "1"
                    p_oHashBenefValue.Item("IDMANDAT") = "0"
                End If

                ' STATUS_ACTION "0" marks a created row. It is set before the enumeration so that
                ' it is inserted.
                p_oHashBenefValue.Item("STATUS_ACTION") = "0"
                ienuBenefInfo = p_oHashBenefValue.GetEnumerator
                While ienuBenefInfo.MoveNext = True

                    ' Here the creation flag is compared with 1, but above it was compared with 0.
                    ' A value such as 2 therefore gets the Mdtheque VALIDTIERS rules with the
                    ' generic column list. In this accepted-list branch empty values are not
                    ' skipped: every accepted key present becomes a column and a value.
                    If m_iCanCreateBenefFromMdtheque = 1 Then
                        '10532 02/06
                        If String.Compare(ienuBenefInfo.Key.ToString, "BENEF_RIB") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "VALIDTIERS") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_BIC_CODE") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_BANK_COUNTRY") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "STATUS_VUNAME") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "STATUS_FULLVUNAME") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "STATUS_ACTION") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_ADDRESS") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_POST_CODE") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_TOWN") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_COUNTRY") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "VPNAME") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_NAME") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_LABEL") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "TYPE") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "BENEF_RIB_TYPE") = 0 OrElse _
                        String.Compare(ienuBenefInfo.Key.ToString, "SOURCE") = 0 Then

                            '22227
                            sFieldValue = ienuBenefInfo.Value.ToString
                            ' Column and value are appended in the same iteration, so the nth
                            ' column always matches the nth value even though Hashtable order is
                            ' unspecified. Example: entries VPNAME and BENEF_NAME produce
                            ' "VPNAME,BENEF_NAME" with values in the same order, or both lists
                            ' reversed.
                            If sbFields.Length = 0 Then
                                sbFields.Append(ienuBenefInfo.Key.ToString)
                            Else
                                sbFields.Append(",")
                                sbFields.Append(ienuBenefInfo.Key.ToString)
                            End If
                            '22227
                            FormatValue(sFieldValue, p_oHashBenefType.Item(ienuBenefInfo.Key.ToString).ToString)
                            If sbValues.Length = 0 Then
                                sbValues.Append(sFieldValue.ToString)
                            Else
                                sbValues.Append(",")
                                sbValues.Append(sFieldValue.ToString)
                            End If
                        End If
                    Else
                        ' The exclusion branch keeps BENEF_NAME and VPNAME, since the new row
                        ' needs them. It drops only the four keys handled by later steps or used
                        ' for routing.
                        If String.Compare(ienuBenefInfo.Key.ToString, "BENEFICIARY_GROUP") = 0 Then
                            Continue While
                        End If
                        If String.Compare(ienuBenefInfo.Key.ToString, "IBAN_KEY") = 0 Then '9841
                            Continue While
                        End If
                        If String.Compare(ienuBenefInfo.Key.ToString, "AVAILABLE_FOR") = 0 Then '12212
                            Continue While
                        End If
                        If String.Compare(ienuBenefInfo.Key.ToString, "LOCAL_OR_CENTRAL") = 0 Then '60229
                            Continue While
                        End If
                        sFieldValue = ""
                        If sbFields.Length = 0 Then
                            sbFields.Append(ienuBenefInfo.Key.ToString)
                        Else
                            sbFields.Append(",")
                            sbFields.Append(ienuBenefInfo.Key.ToString)
                        End If
                        ' A non-central insert stores CP_Name in VPNAME instead of the hashtable
                        ' value; the originating entity goes into VPNAMEORI, prepended below.
                        If String.Compare(ienuBenefInfo.Key.ToString, "VPNAME") = 0 Then '60229
                            If bCentralDb Then
                                sFieldValue = ienuBenefInfo.Value.ToString
                            Else
                                sFieldValue = CP_Name
                            End If
                        Else
                            sFieldValue = ienuBenefInfo.Value.ToString
                        End If
                        FormatValue(sFieldValue, p_oHashBenefType.Item(ienuBenefInfo.Key.ToString).ToString)
                        If sbValues.Length = 0 Then
                            sbValues.Append(sFieldValue.ToString)
                        Else
                            sbValues.Append(",")
                            sbValues.Append(sFieldValue.ToString)
                        End If
                    End If
                End While
                '22227
                If bCentralDb Then '60229
                    sbQuery.Append(" INSERT INTO BENEF (")
                    sbQuery.Append(sbFields.ToString)
                    sbQuery.Append(") VALUES (")
                    sbQuery.Append(sbValues)
                    sbQuery.Append(")")
                Else
                    ' Example: with Entity_Name E and CP_Name C, a non-central creation yields a
                    ' row with VPNAMEORI 'E' and VPNAME 'C', the remaining columns following in
                    ' sbFields order.
                    sbQuery.Append(" INSERT INTO BENEF (VPNAMEORI,")
                    sbQuery.Append(sbFields.ToString)
                    sbQuery.Append(") VALUES ('")
                    sbQuery.Append(Entity_Name)
                    sbQuery.Append("',")
                    sbQuery.Append(sbValues)
                    sbQuery.Append(")")
                End If
                '
                p_oCmd.CommandText = sbQuery.ToString
                sbQuery.Remove(0, sbQuery.Length)
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                ' As with updates, the counter rises only after Execute returns without throwing.
                p_iNbOfCrea += 1
                If m_iCanCreateBenefFromMdtheque <> 0 Then
                    p_oHashBenefValue.Item("IDMANDAT") = "0"
                End If
            End If
            '******************************************************************************** GROUPE BENEFICIAIRE ******************************************************************
            If bCentralDb Then '60229
                ' Group membership is handled only for central rows with a non-empty
                ' BENEFICIARY_GROUP. A missing key throws here, outside the inner Try, and so
                ' still aborts the method.
                If Not String.IsNullOrEmpty(p_oHashBenefValue.Item("BENEFICIARY_GROUP").ToString) Then
                    ' The inner Try swallows every failure in the group step. A bad group id or a
                    ' failing group statement therefore leaves the beneficiary write in place, and
                    ' the method still returns True.
                    Try
                        ' Parsing to Long and formatting back with the invariant culture lets only
                        ' a plain integer reach the SQL text. Example: " 42" and "+42" both become
                        ' "42", while "4.2" or "abc" throw FormatException and the group step is
                        ' skipped.
                        Dim sGroupId As String = Long.Parse(p_oHashBenefValue.Item("BENEFICIARY_GROUP").ToString, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
                        sbQuery.Append("select 1 from GRP_BENEF_LIST where IDGRP=")
                        sbQuery.Append(sGroupId)
                        sbQuery.Append(" AND VPNAME='")
                        sbQuery.Append(Entity_Name)
                        '22227 change system to N'system'
                        sbQuery.Append("' AND BENEF_NAME=N'")
                        sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                        sbQuery.Append("'")
                        '
                        p_oCmd.CommandText = sbQuery.ToString
                        sbQuery.Remove(0, sbQuery.Length)
                        rsTemp = p_oCmd.Execute(, , CommandTypeEnum.adCmdUnspecified)
                        ' Membership is inserted only when the lookup finds no row, so importing
                        ' the same beneficiary again does not duplicate the GRP_BENEF_LIST entry.
                        If rsTemp.EOF Then
                            FreeDbContext(rsTemp, Nothing, Nothing, 0)
                            '10629 28/07/08 22227
                            sbQuery.Append("insert into GRP_BENEF_LIST (IDGRP,VPNAME,BENEF_NAME) values (")
                            sbQuery.Append(sGroupId)
                            sbQuery.Append(",'")
                            sbQuery.Append(Entity_Name)
                            sbQuery.Append("',")
                            '22227 change system to N'system'
                            sbQuery.Append("N'")
                            sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                            sbQuery.Append("' )")
                            '
                            p_oCmd.CommandText = sbQuery.ToString
                            sbQuery.Remove(0, sbQuery.Length)
                            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                            ' On mode 1 creation only, a group row for Entity_Name with VALIDTIERS
                            ' = 1 marks the new beneficiary validated with STATUS_ACTION 1001.
                            ' This overrides the VALIDTIERS chosen before the insert.
                            If p_iMode = 1 Then
                                '
                                sbQuery.Append("select VALIDTIERS from GRP_BENEF WHERE IDGRP = ")
                                sbQuery.Append(sGroupId)
                                sbQuery.Append(" AND VPNAME = '")
                                sbQuery.Append(Entity_Name)
                                sbQuery.Append("' AND VALIDTIERS = 1")
                                p_oCmd.CommandText = sbQuery.ToString
                                sbQuery.Remove(0, sbQuery.Length)
                                rsTemp = p_oCmd.Execute(, , CommandTypeEnum.adCmdUnspecified)
                                If Not rsTemp.EOF Then
                                    FreeDbContext(rsTemp, Nothing, Nothing, 0)
                                    sbQuery.Append("UPDATE BENEF SET VALIDTIERS = 1,STATUS_ACTION = 1001 WHERE BENEF_NAME = N'")
                                    sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                                    sbQuery.Append("' AND VPNAME = '")
                                    sbQuery.Append(Entity_Name)
                                    sbQuery.Append("'")
                                    p_oCmd.CommandText = sbQuery.ToString
                                    sbQuery.Remove(0, sbQuery.Length)
                                    p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                                End If
                                '
                                FreeDbContext(rsTemp, Nothing, Nothing, 0)
                            End If '10629
                        End If '101350
                        FreeDbContext(rsTemp, Nothing, Nothing, 0)
                    Catch
                    End Try
                End If
            Else
                ' For non-central rows, access is rebuilt only on mode 1 creation. Each grant
                ' deletes the existing BENEFFIACCESS rows for the same entity and name before
                ' inserting, so a rerun leaves one row per pair.
                If p_iMode = 1 Then
                    ' An access setting of 0 grants the beneficiary to every VPNAME in ENTITE
                    ' whose NAME_CP is CP_Name; this includes the default when BENEFFICREA was not
                    ' read or had no row. Any other setting grants it to Entity_Name alone.
                    If iBenefAccess = 0 Then

                        '22227
                        sbQuery.Append("DELETE FROM BENEFFIACCESS WHERE VPNAME in (SELECT VPNAME FROM ENTITE WHERE NAME_CP = '")
                        sbQuery.Append(CP_Name)
                        sbQuery.Append("') AND BENEF_NAME = N'")
                        sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                        sbQuery.Append("'")
                        p_oCmd.CommandText = sbQuery.ToString
                        sbQuery.Remove(0, sbQuery.Length)
                        p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                        sbQuery.Append("INSERT INTO BENEFFIACCESS (VPNAME,BENEF_NAME) SELECT VPNAME,N'")
                        sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                        sbQuery.Append("' FROM ENTITE WHERE NAME_CP = '")
                        sbQuery.Append(CP_Name)
                        sbQuery.Append("'")
                        ' The builder is not cleared after this statement. Its text cannot leak
                        ' into a later one, because reaching this branch needs bCentralDb False,
                        ' which rules out CP_Type 1 and so the AVAILABLE_FOR block below.
                        p_oCmd.CommandText = sbQuery.ToString()
                        p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                    Else

                        '22227
                        sbQuery.Append("DELETE FROM BENEFFIACCESS WHERE VPNAME = '")
                        sbQuery.Append(Entity_Name)
                        sbQuery.Append("' AND BENEF_NAME = N'")
                        sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                        sbQuery.Append("'")
                        p_oCmd.CommandText = sbQuery.ToString
                        sbQuery.Remove(0, sbQuery.Length)
                        p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                        sbQuery.Append("INSERT INTO BENEFFIACCESS (VPNAME,BENEF_NAME) values ('")
                        sbQuery.Append(Entity_Name)
                        sbQuery.Append("',N'")
                        sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                        sbQuery.Append("')")
                        p_oCmd.CommandText = sbQuery.ToString()
                        p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                    End If
                End If
            End If

            ' When CP_Type is 1, AVAILABLE_FOR names the entities to grant. "*" means every VPNAME
            ' in ENTITE whose NAME_CP equals Entity_Name; anything else is split on ';'. An empty
            ' value adds no access rows.
            If CP_Type = 1 Then
                If Not String.IsNullOrEmpty(p_oHashBenefValue.Item("AVAILABLE_FOR").ToString) Then
                    If String.Compare(p_oHashBenefValue.Item("AVAILABLE_FOR").ToString, "*") = 0 Then
                        '22227
                        sbQuery.Append("DELETE FROM BENEFFIACCESS WHERE VPNAME in (SELECT VPNAME FROM ENTITE WHERE NAME_CP = '")
                        sbQuery.Append(Entity_Name)
                        sbQuery.Append("') AND BENEF_NAME = N'")
                        sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                        sbQuery.Append("'")
                        p_oCmd.CommandText = sbQuery.ToString
                        sbQuery.Remove(0, sbQuery.Length)
                        p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                        sbQuery.Append("INSERT INTO BENEFFIACCESS (VPNAME,BENEF_NAME) SELECT VPNAME,N'")
                        sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                        sbQuery.Append("' FROM ENTITE WHERE NAME_CP = '")
                        sbQuery.Append(Entity_Name)
                        sbQuery.Append("'")
                        p_oCmd.CommandText = sbQuery.ToString()
                        p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                    Else
                        ' Each name gets its own delete-then-insert pair. Example: "A;B" runs four
                        ' statements granting A and B. A doubled or trailing ';' yields an empty
                        ' element, which is sent as VPNAME ''.
                        Dim strTmp() As String = p_oHashBenefValue.Item("AVAILABLE_FOR").ToString.Split(";"c)
                        Dim ix As Integer
                        For ix = 0 To strTmp.GetLength(0) - 1
                            '22227
                            sbQuery.Append("DELETE FROM BENEFFIACCESS WHERE VPNAME = '")
                            sbQuery.Append(strTmp(ix).Replace("'", "''"))
                            sbQuery.Append("' AND BENEF_NAME = N'")
                            sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                            sbQuery.Append("'")
                            p_oCmd.CommandText = sbQuery.ToString
                            sbQuery.Remove(0, sbQuery.Length)
                            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                            '22227
                            sbQuery.Append("INSERT INTO BENEFFIACCESS (VPNAME,BENEF_NAME) values ('")
                            sbQuery.Append(strTmp(ix).Replace("'", "''"))
                            sbQuery.Append("',N'")
                            sbQuery.Append(p_oHashBenefValue.Item("BENEF_NAME").ToString.Replace("'", "''")) '12207
                            sbQuery.Append("')")
                            p_oCmd.CommandText = sbQuery.ToString
                            sbQuery.Remove(0, sbQuery.Length)
                            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                        Next
                    End If
                End If
            End If

            ' bRet becomes True only once every statement above has run. A failure inside the
            ' group step is the only one that still reaches here.
            bRet = True

        Catch ex As Exception
            ' rsTemp is released before the error is raised. The stack trace, wrapped in an
            ' HTML-style comment, is attached only while WriteStackTrace is still False. The
            ' member then stays True, so later errors from either method here carry only the
            ' message.
            FreeDbContext(rsTemp, Nothing, Nothing, 0)
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[14006]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[14006]" & ex.Message)
            End If
        Finally
            sbFields = Nothing
            sbValues = Nothing
            sbQuery = Nothing
        End Try
        Return bRet
    End Function


    ''' <summary>
    ''' Public entry point for one record: m_CtrlBenef checks it, receiving the reject and IBAN
    ''' counters, and the database write runs only if that check returns True. p_blnSuccess ends up
    ''' holding the result of whichever step ran last.
    ''' </summary>
    Public Sub RecordBenef(ByRef p_oCmd As Command, ByRef p_hwdRptRejectFile As IO.StreamWriter, ByRef p_blnSuccess As Boolean, ByVal p_intI As Integer, ByVal p_iConvRib As Integer, ByRef p_oHashBenefValue As Collections.Hashtable, ByRef p_oHashBenefType As Collections.Hashtable, ByRef p_iMode As Integer, ByRef p_iNbOfCrea As Integer, ByRef p_iNbOfRej As Integer, ByRef p_iNbOfMod As Integer, ByRef p_iIbanMod As Integer)
        Dim sOldSenderName As String = Nothing
        Try
            ' sOldSenderName starts as Nothing and is handed to m_CtrlBenef. Whatever it holds
            ' afterwards becomes p_strOldCpte, the account compared with BENEF_RIB in strict
            ' update mode. Likewise, p_iMode as it stands after the check selects creation or
            ' update.
            p_blnSuccess = m_CtrlBenef(p_oHashBenefValue, p_hwdRptRejectFile, _
                    p_intI, p_iConvRib, p_oCmd, p_iMode, p_iNbOfRej, p_iIbanMod, sOldSenderName)
            If p_blnSuccess Then
                p_blnSuccess = m_ImpBenefInDatabase(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, p_oCmd, _
                        p_iMode, p_oHashBenefType, p_iNbOfCrea, p_iNbOfMod, sOldSenderName)
            End If

        Catch ex As Exception
            ' Same first-error stack-trace rule as in m_ImpBenefInDatabase, reported under code
            ' 14001.
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[14001]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[14001]" & ex.Message)
            End If
        Finally
            sOldSenderName = Nothing
        End Try
    End Sub
End Class
