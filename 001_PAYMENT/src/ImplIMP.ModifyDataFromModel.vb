' Applies an import template to one pending transfer row. It reads the VIR_TEMPLATE record that
' matches the entity, the template name and the transfer type, together with its category from
' CAT_TRANS_PAY. Each non-empty template value is then copied into the VIR_TMP row with the same
' IDTRSVIR. The caller supplies the open command, the current VIR_TMP row, the column list to
' select and a table of field descriptions used as report labels. A template value replaces the
' row's value only when that value is empty or forcing is "1", and when reporting is on every
' change is logged inside one fmdf element per row.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.IO
Imports System.Text


Partial Public Class ImplIMP
    Inherits BASE

#Region "Members"

#End Region

#Region "Méthodes privées pour import par modèle"


    ''' <summary>
    ''' Builds a comma-separated SET list from the template and issues a single UPDATE. p_strCol
    ''' must name columns that also exist in p_objOldValRs, because each template field is read
    ''' again from the old row by its upper-cased name. p_strForceModelValues is compared with the
    ''' exact string "1", so any other value, including Nothing, means "fill empty fields only".
    ''' Failures are turned into a COM exception prefixed with [2001].
    ''' </summary>
    Private Sub m_ModifyDataFromModel(ByRef p_oCmd As ADODB.Command, ByVal p_strVirType As String, ByRef p_objOldValRs As ADODB.Recordset, ByVal p_strModelTemplate As String, ByVal p_strForceModelValues As String, ByVal p_blnForceCat As Boolean, ByRef p_hwdFieldModFile As System.IO.StreamWriter, ByRef p_strCol As System.Text.StringBuilder, ByRef p_hashDesc As System.Collections.Hashtable)
        Dim l_objValStr As New StringBuilder("", 4096)
        Dim l_strOldVal As String = Nothing
        Dim l_strNewVal As String = Nothing
        Dim l_datOldVal As DateTime = DateTime.MinValue
        Dim l_datNewVal As DateTime = DateTime.MinValue
        Dim l_objUpdStr As New StringBuilder("")
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_nShort As Short
        Dim l_nFieldCount As Integer
        Dim l_strFieldName As String
        Dim l_nTypeChamp As ADODB.DataTypeEnum
        Dim l_strEntityName As String

        Try
            ' Opens the report element for this row; every normal exit below writes the matching
            ' closing tag.
            If Gen_Rpt = True Then p_hwdFieldModFile.WriteLine("<fmdf id=""{0}"">", p_objOldValRs.Fields("IDTRSVIR").Value.ToString)
            ' The entity name goes straight into the SQL text, so a Nothing value becomes an empty
            ' string and quotes are doubled to keep the literal intact.
            l_strEntityName = If(Entity_Name, String.Empty).Replace("'", "''")
            ' Each transfer-type code selects one VIR_TYPE value: vts=1, vdom=2, vint=3, vcom=4,
            ' chq=5, prelev=6. Only templates flagged AS_IMPORT=1 for the current entity are
            ' eligible, and the LEFT JOIN still returns the template when it has no category,
            ' leaving LIBELLE and IDCAT empty.
            If (String.Compare(p_strVirType, "vts") = 0) Then
                l_objValStr.Append("select ")
                l_objValStr.Append(p_strCol.ToString)
                l_objValStr.Append(",CAT_TRANS_PAY.LIBELLE,CAT_TRANS_PAY.IDCAT from VIR_TEMPLATE LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' where VIR_TEMPLATE.VIR_TYPE=1 AND VIR_TEMPLATE.AS_IMPORT=1 AND VIR_TEMPLATE.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' AND VIR_TEMPLATE.TEMPLATE_NAME=N'")
                l_objValStr.Append(p_strModelTemplate.Replace("'", "''"))
                l_objValStr.Append("'")

            ElseIf (String.Compare(p_strVirType, "vdom") = 0) Then
                l_objValStr.Append("select ")
                l_objValStr.Append(p_strCol.ToString)
                l_objValStr.Append(", CAT_TRANS_PAY.LIBELLE,CAT_TRANS_PAY.IDCAT from VIR_TEMPLATE LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' where VIR_TEMPLATE.VIR_TYPE=2 AND VIR_TEMPLATE.AS_IMPORT=1 AND VIR_TEMPLATE.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' AND VIR_TEMPLATE.TEMPLATE_NAME=N'")
                l_objValStr.Append(p_strModelTemplate.Replace("'", "''"))
                l_objValStr.Append("'")

            ElseIf (String.Compare(p_strVirType, "vint") = 0) Then
                l_objValStr.Append("select ")
                l_objValStr.Append(p_strCol.ToString)
                l_objValStr.Append(", CAT_TRANS_PAY.LIBELLE,CAT_TRANS_PAY.IDCAT from VIR_TEMPLATE LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' where VIR_TEMPLATE.VIR_TYPE=3 AND VIR_TEMPLATE.AS_IMPORT=1 AND VIR_TEMPLATE.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' AND VIR_TEMPLATE.TEMPLATE_NAME=N'")
                l_objValStr.Append(p_strModelTemplate.Replace("'", "''"))
                l_objValStr.Append("'")

            ElseIf (String.Compare(p_strVirType, "vcom") = 0) Then
                l_objValStr.Append("select ")
                l_objValStr.Append(p_strCol.ToString)
                l_objValStr.Append(", CAT_TRANS_PAY.LIBELLE,CAT_TRANS_PAY.IDCAT from VIR_TEMPLATE LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' where VIR_TEMPLATE.VIR_TYPE=4 AND VIR_TEMPLATE.AS_IMPORT=1 AND VIR_TEMPLATE.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' AND VIR_TEMPLATE.TEMPLATE_NAME=N'")
                l_objValStr.Append(p_strModelTemplate.Replace("'", "''"))
                l_objValStr.Append("'")

            ElseIf (String.Compare(p_strVirType, "chq") = 0) Then
                l_objValStr.Append("select ")
                l_objValStr.Append(p_strCol.ToString)
                l_objValStr.Append(", CAT_TRANS_PAY.LIBELLE,CAT_TRANS_PAY.IDCAT from VIR_TEMPLATE LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' where VIR_TEMPLATE.VIR_TYPE=5 AND VIR_TEMPLATE.AS_IMPORT=1 AND VIR_TEMPLATE.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' AND VIR_TEMPLATE.TEMPLATE_NAME=N'")
                l_objValStr.Append(p_strModelTemplate.Replace("'", "''"))
                l_objValStr.Append("'")

            ElseIf (String.Compare(p_strVirType, "prelev") = 0) Then
                l_objValStr.Append("select ")
                l_objValStr.Append(p_strCol.ToString)
                l_objValStr.Append(", CAT_TRANS_PAY.LIBELLE,CAT_TRANS_PAY.IDCAT from VIR_TEMPLATE LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' where VIR_TEMPLATE.VIR_TYPE=6 AND VIR_TEMPLATE.AS_IMPORT=1 AND VIR_TEMPLATE.VPNAME='")
                l_objValStr.Append(l_strEntityName)
                l_objValStr.Append("' AND VIR_TEMPLATE.TEMPLATE_NAME=N'")
                l_objValStr.Append(p_strModelTemplate.Replace("'", "''"))
                l_objValStr.Append("'")


            End If
            ' The same builder first carries the SELECT text and is then emptied so that it can
            ' collect the SET assignments.
            p_oCmd.CommandText = l_objValStr.ToString
            l_oRs = p_oCmd.Execute
            l_objValStr.Remove(0, l_objValStr.Length)

            ' With no matching template the row is left unchanged; only a "not found" item is
            ' reported before leaving through Exit Try.
            If l_oRs.EOF Then
                'Modèle non trouvé, pas de mise à jour.
                If Gen_Rpt = True Then p_hwdFieldModFile.WriteLine("<item><label i=""IDS_IMPMOD_NOFOUND"">{0}</label><old/><new/></item>", p_strModelTemplate.ToString)
                If Gen_Rpt = True Then p_hwdFieldModFile.WriteLine("</fmdf>")
                l_oRs.Close()
                l_oRs = Nothing
                Exit Try
            End If

            ' The category is set only when the caller asks for it, the row has no IDCAT yet and
            ' the template has one. The report shows the old and new LIBELLE rather than the ids.
            If (p_blnForceCat = True) AndAlso (String.IsNullOrEmpty(p_objOldValRs.Fields("IDCAT").Value.ToString) = True) AndAlso (String.IsNullOrEmpty(l_oRs.Fields("IDCAT").Value.ToString) = False) Then
                If (Gen_Rpt = True) Then p_hwdFieldModFile.WriteLine("<item><label i=""IDS_PAY_CATEGORIE""/><old><![CDATA[{0}]]></old><new><![CDATA[{1}]]></new></item>", p_objOldValRs.Fields("LIBELLE").Value.ToString, l_oRs.Fields("LIBELLE").Value.ToString)
                l_objValStr.Append("IDCAT = ")
                l_objValStr.Append(l_oRs.Fields("IDCAT").Value.ToString)
                l_objValStr.Append(",")
            End If

            ' Walks every template column by position. LIBELLE and IDCAT are skipped here because
            ' the category was handled above, and empty template values are skipped so that they
            ' never clear data on the row.
            For l_nFieldCount = 0 To l_oRs.Fields.Count - 1
                l_nTypeChamp = l_oRs.Fields(l_nFieldCount).Type
                l_strFieldName = l_oRs.Fields(l_nFieldCount).Name.ToUpper

                If (String.Compare(l_strFieldName, "LIBELLE") = 0) OrElse (String.Compare(l_strFieldName, "IDCAT") = 0) OrElse (String.IsNullOrEmpty(l_oRs.Fields(l_nFieldCount).Value.ToString) = True) Then
                    GoTo NextField              'Libellé non traité, ni IDCAT.
                End If

                ' Date columns are handled apart from the Select Case below, and MinValue stands
                ' for "no date". A date is written when the row has none or forcing is on, and
                ' only if the template really has one.
                If (l_nTypeChamp = ADODB.DataTypeEnum.adDBTimeStamp) Then       'Champs Date uniquement (YYYYMMDD)
                    If (String.IsNullOrEmpty(p_objOldValRs.Fields(l_strFieldName).Value.ToString) = False) Then l_datOldVal = CType(p_objOldValRs.Fields(l_strFieldName).Value, Date)
                    If (String.IsNullOrEmpty(l_oRs.Fields(l_strFieldName).Value.ToString) = False) Then l_datNewVal = CType(l_oRs.Fields(l_strFieldName).Value, Date)
                    If (System.DateTime.Equals(l_datOldVal, DateTime.MinValue) = True) OrElse (String.Compare(p_strForceModelValues, "1") = 0) Then
                        If (System.DateTime.Equals(l_datNewVal, DateTime.MinValue) = False) Then
                            If Gen_Rpt = True Then p_hwdFieldModFile.WriteLine("<item><label i=""{2}""/><old><![CDATA[{0}]]></old><new><![CDATA[{1}]]></new></item>", l_datOldVal.ToString, l_datNewVal.ToString, p_hashDesc.Item(l_strFieldName))
                            l_objValStr.Append(l_strFieldName)
                            l_objValStr.Append(" = ")
                            l_objValStr.Append("{ts '")
                            ' Only the date part is kept. It is written as an ODBC timestamp
                            ' escape with the time fixed at midnight, for example {ts 'yyyy-MM-dd
                            ' 00:00:00'}.
                            l_objValStr.Append(l_datNewVal.ToString("yyyy-MM-dd"))
                            l_objValStr.Append(" 00:00:00'}")
                            l_objValStr.Append(",")
                        End If
                    End If
                    ' These variables live across loop passes, so they are reset here. Otherwise a
                    ' date from one field would be treated as the old or new value of the next
                    ' date field.
                    l_datOldVal = DateTime.MinValue
                    l_datNewVal = DateTime.MinValue
                    GoTo NextField
                End If

                Select Case l_nTypeChamp
                    ' Text template values are trimmed and quotes are doubled, then written as a
                    ' Unicode literal. For example, l'agence becomes FIELD = N'l''agence'.
                    Case ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adWChar, ADODB.DataTypeEnum.adVarWChar

                        l_strOldVal = p_objOldValRs.Fields(l_strFieldName).Value.ToString
                        l_strNewVal = l_oRs.Fields(l_strFieldName).Value.ToString.Trim

                        If String.IsNullOrEmpty(l_strOldVal) OrElse (String.Compare(p_strForceModelValues, "1") = 0) Then
                            If (String.IsNullOrEmpty(l_strNewVal) = False) Then
                                If Gen_Rpt = True Then p_hwdFieldModFile.WriteLine("<item><label i=""{2}""/><old><![CDATA[{0}]]></old><new><![CDATA[{1}]]></new></item>", l_strOldVal, l_strNewVal, p_hashDesc.Item(l_strFieldName))
                                l_objValStr.Append(l_strFieldName)
                                l_objValStr.Append(" = N'")
                                l_objValStr.Append(l_strNewVal.Replace("'", "''").ToString)
                                l_objValStr.Append("',")
                            End If
                        End If
                        l_strOldVal = Nothing
                        l_strNewVal = Nothing

                    Case Else
                        ' For the flags and codes listed here the threshold is -1, so a template
                        ' value of 0 is still copied. For every other numeric field the threshold
                        ' stays 0, and only positive template values are copied.
                        If (String.Compare(l_strFieldName, "FINALITY") = 0) _
                                OrElse (String.Compare(l_strFieldName, "ALERTBENEF") = 0) _
                                OrElse (String.Compare(l_strFieldName, "ALERTBENEFBQ") = 0) _
                                OrElse (String.Compare(l_strFieldName, "REGCONTRAT") = 0) _
                                OrElse (String.Compare(l_strFieldName, "REGEXCLUSIF") = 0) _
                                OrElse (String.Compare(l_strFieldName, "IDNECBENEF") = 0) _
                                OrElse (String.Compare(l_strFieldName, "EXECPRIORIT") = 0) _
                                OrElse (String.Compare(l_strFieldName, "EXECRTGS") = 0) _
                                OrElse (String.Compare(l_strFieldName, "REGINTRAGROUP") = 0) _
                                OrElse (String.Compare(l_strFieldName, "PAYACOMPENS") = 0) _
                                OrElse (String.Compare(l_strFieldName, "IMP_FRAIS") = 0) _
                                OrElse (String.Compare(l_strFieldName, "ACHPREVDEV") = 0) _
                                OrElse (String.Compare(l_strFieldName, "MONTANTENDEVT") = 0) _
                                OrElse (String.Compare(l_strFieldName, "VSTOCKAGE") = 0) _
                                OrElse (String.Compare(l_strFieldName, "VVENTE") = 0) _
                                OrElse (String.Compare(l_strFieldName, "WTYPEACTION") = 0) _
                                OrElse (String.Compare(l_strFieldName, "REGINTRA") = 0) _
                                OrElse (String.Compare(l_strFieldName, "PRELEV_TYPE") = 0) _
                                OrElse (String.Compare(l_strFieldName, "FIRSTPRESENTATIONDAY") = 0) _
                                OrElse (String.Compare(l_strFieldName, "ACHAT_PREALABLE") = 0) _
                                Then
                            l_nShort = -1
                        Else
                            l_nShort = 0
                        End If
                        If l_nTypeChamp = ADODB.DataTypeEnum.adBoolean Then
                            ' VB converts True to -1, so multiplying by -1 yields 1 for True and 0
                            ' for False. A True template value (1 > threshold) is therefore always
                            ' a candidate. A False one (0) is copied only for the listed fields,
                            ' where 0 > -1.
                            l_strOldVal = (CType(p_objOldValRs.Fields(l_strFieldName).Value, Integer) * -1).ToString
                            l_strNewVal = (CType(l_oRs.Fields(l_strFieldName).Value, Integer) * -1).ToString
                            If String.IsNullOrEmpty(l_strNewVal) = False Then
                                If (String.IsNullOrEmpty(l_strOldVal) OrElse (String.Compare(p_strForceModelValues, "1") = 0)) Then
                                    ' The comparison uses the threshold chosen above. For an
                                    ' unlisted boolean field set to False, 0 > 0 fails and nothing
                                    ' is written.
                                    If (CType(l_strNewVal, Integer) > l_nShort) Then
                                        If Gen_Rpt = True Then p_hwdFieldModFile.WriteLine("<item><label i=""{2}""/><old><![CDATA[{0}]]></old><new><![CDATA[{1}]]></new></item>", l_strOldVal, l_strNewVal, p_hashDesc.Item(l_strFieldName))
                                        l_objValStr.Append(l_strFieldName)
                                        l_objValStr.Append(" = ")
                                        l_objValStr.Append(l_strNewVal.ToString)
                                        l_objValStr.Append(",")
                                    End If
                                End If
                            End If
                            l_strOldVal = Nothing
                            l_strNewVal = Nothing
                        Else
                            ' The remaining types are compared as Double against the same
                            ' threshold. For example, a template value of 0 is written for
                            ' FINALITY (0 > -1) but skipped for an unlisted amount (0 > 0 is
                            ' false).
                            l_strOldVal = p_objOldValRs.Fields(l_strFieldName).Value.ToString
                            l_strNewVal = l_oRs.Fields(l_strFieldName).Value.ToString
                            If (String.IsNullOrEmpty(l_strNewVal) = False) Then
                                If (String.IsNullOrEmpty(l_strOldVal) OrElse String.Compare(p_strForceModelValues, "1") = 0) Then
                                    If (CType(l_strNewVal, Double) > l_nShort) Then
                                        If Gen_Rpt = True Then p_hwdFieldModFile.WriteLine("<item><label i=""{2}""/><old><![CDATA[{0}]]></old><new><![CDATA[{1}]]></new></item>", l_strOldVal, l_strNewVal, p_hashDesc.Item(l_strFieldName))
                                        l_objValStr.Append(l_strFieldName)
                                        l_objValStr.Append(" = ")
                                        ' Numeric values go through the base class AmountToSql
                                        ' rather than being appended as raw text.
                                        l_objValStr.Append(MyBase.AmountToSql(l_strNewVal.ToString))
                                        l_objValStr.Append(",")
                                    End If
                                End If
                            End If
                            l_strOldVal = Nothing
                            l_strNewVal = Nothing
                        End If

                End Select

NextField:    'Gestion de la mise à jour: Si champ non vide, que donnée modèle vide ou forçage avec ID=1,

            Next l_nFieldCount

            l_oRs.Close()
            l_oRs = Nothing

            ' An empty SET list means no field qualified, and then no UPDATE is sent at all.
            If String.IsNullOrEmpty(l_objValStr.ToString) = False Then 'Si champ remplis on met à jour la table temporaire.

                l_objUpdStr.Append(" UPDATE VIR_TMP SET ")
                ' Every assignment ends with a comma, so the last character is cut off. For
                ' example, "IDCAT = 7,FINALITY = 0," becomes "UPDATE VIR_TMP SET IDCAT =
                ' 7,FINALITY = 0 WHERE IDTRSVIR = 42" for row 42.
                l_objUpdStr.Append(l_objValStr.ToString.Substring(0, l_objValStr.Length - 1))
                l_objUpdStr.Append(" WHERE IDTRSVIR = ")
                l_objUpdStr.Append(p_objOldValRs.Fields("IDTRSVIR").Value.ToString)

                p_oCmd.CommandText = l_objUpdStr.ToString
                ' The UPDATE returns no rows, so adExecuteNoRecords tells ADO not to build a
                ' recordset.
                p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            End If

            ' Closes the report element opened at the start; the not-found path closes it on its
            ' own before leaving.
            If Gen_Rpt = True Then p_hwdFieldModFile.WriteLine("</fmdf>")        'modification des champs par modèle
            l_objValStr = Nothing
            l_objUpdStr = Nothing
            Exit Sub

        Catch ex As Exception
            l_objValStr = Nothing
            l_objUpdStr = Nothing
            l_strOldVal = Nothing
            l_strNewVal = Nothing
            l_datOldVal = DateTime.MinValue
            l_datNewVal = DateTime.MinValue
            ' Releases the template recordset if it is still open before the error is raised
            ' again.
            Call FreeDbContext(l_oRs, Nothing, Nothing, 0)
            ' WriteStackTrace is a shared flag. Only the first error to get here has its stack
            ' trace embedded as an XML comment in the message; later errors carry just the [2001]
            ' code and the text.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[2001]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[2001]" & ex.Message)
            End If
        End Try
    End Sub
#End Region
End Class
