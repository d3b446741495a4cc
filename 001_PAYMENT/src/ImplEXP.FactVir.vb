' Builds the export field layout and the XML body of transfer rows for this export class.
' m_FormatExpField turns the numeric TYPETRANS code into an attribute key, loads the XML
' configuration and calls m_UpdateRecordSet on one or more sections. m_UpdateRecordSet walks each
' section recursively and adds a FIELDNAME/XMLID row for every field element flagged "true" for
' that key. m_GetFactVir picks a SQL builder by transfer type, runs it through the caller's
' Command and streams each result row as CDATA columns numbered from a column-name hashtable.
' m_InitSqlField splits a field list into two comma-joined column lists. Every method reports
' failure through RaiseComException with its own bracketed code.
Imports ADODB
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class ImplEXP
    Inherits BASE


#Region "Méthodes mutualisées"

    'Spécifique signature
    Private Sub m_UpdateRecordSet(ByRef p_objField As Hashtable, ByRef p_objXML As XmlDocument, ByVal p_strNodeName As String,
                    ByRef p_oRS As Recordset, ByVal p_strTypeTrans As String)
        '^*****************************************************************************
        'But : met à jour le recordset contenant le format pour chaque champ
        'Entrées : p_objField : Hashtable contenant les champs
        '          p_objXML : Objet Xml contenant la config XML
        '          p_strNodeName : Node à traiter
        '          p_oRS : objet recordset
        '          p_strTypeTrans : type de transaction
        '*****************************************************************************
        Dim intCount As Integer
        ' Each row added carries the configuration id in XMLID and the database field name found
        ' under that id in p_objField in FIELDNAME. The method recurses by extending the XPath one
        ' level for each nested element that is not a field definition, so the whole subtree under
        ' p_strNodeName is visited.
        Dim xmlListe As XmlNodeList
        Dim xmlCurrentNode As XmlNode
        Dim xmlCurrentAttribute As XmlAttribute
        Dim collAttributes As XmlAttributeCollection
        ' Holds the attribute values read from the configuration elements. Every key produced by
        ' the code mapping in m_FormatExpField is seeded here with an empty string, so the lookup
        ' on p_strTypeTrans below always finds an entry, even when an element lacks that
        ' attribute.
        Dim HSHFieldname As New Collections.Hashtable(50)

        Try
            ' SelectNodes is evaluated from the root element, so p_strNodeName is a path below the
            ' root such as "Parties" or "Parties/Child", and every node matching that path is
            ' processed.
            xmlListe = p_objXML.DocumentElement.SelectNodes(p_strNodeName)
            HSHFieldname.Add("id", "")
            HSHFieldname.Add("in", "")
            HSHFieldname.Add("do", "")
            HSHFieldname.Add("co", "")
            HSHFieldname.Add("vt", "")
            HSHFieldname.Add("ch", "")
            HSHFieldname.Add("pr", "")
            HSHFieldname.Add("ti", "")
            HSHFieldname.Add("ticompxbe", "")
            HSHFieldname.Add("op", "")
            HSHFieldname.Add("mdt", "")
            HSHFieldname.Add("mdtcompxbe", "")
            HSHFieldname.Add("ics", "")
            HSHFieldname.Add("icscompxbe", "")
            HSHFieldname.Add("use", "")
            For Each xmlCurrentNode In xmlListe
                ' Children are visited by index so that a child's name can be appended to the path
                ' for recursion.
                For intCount = 0 To xmlCurrentNode.ChildNodes.Count - 1
                    ' A child whose first child is a CDATA section is treated as a field
                    ' definition. Any other child is treated as a container and explored by
                    ' recursion.
                    If xmlCurrentNode.ChildNodes(intCount).HasChildNodes AndAlso
                                String.Compare(xmlCurrentNode.ChildNodes(intCount).ChildNodes(0).Name, "#cdata-section") = 0 Then

                        collAttributes = xmlCurrentNode.ChildNodes(intCount).Attributes

                        'Lecture des attributes classique
                        For Each xmlCurrentAttribute In collAttributes
                            ' Attribute names are lowercased, so VT="true" and vt="true" set the
                            ' same key.
                            HSHFieldname.Item(xmlCurrentAttribute.Name.ToLower) = xmlCurrentAttribute.InnerText
                        Next
                        ' String.Compare is case-sensitive here, so only the exact value "true"
                        ' includes the field, and "True" does not. Example: with p_strTypeTrans
                        ' "mdt", an element carrying id="12" mdt="true" adds a row whose XMLID is
                        ' 12.
                        If String.Compare(HSHFieldname.Item(p_strTypeTrans).ToString, "true") = 0 Then
                            p_oRS.AddNew()
                            p_oRS.Fields("XMLID").Value = HSHFieldname.Item("id").ToString
                            ' A missing key and a blank value in p_objField both store an empty
                            ' FIELDNAME. The row is still added, so the XML id appears in the
                            ' layout without a database field.
                            If p_objField.Item(HSHFieldname.Item("id").ToString) Is Nothing Then
                                p_oRS.Fields("FIELDNAME").Value = ""
                            ElseIf String.IsNullOrEmpty(p_objField.Item(HSHFieldname.Item("id").ToString).ToString.Trim()) Then
                                p_oRS.Fields("FIELDNAME").Value = ""
                            Else
                                p_oRS.Fields("FIELDNAME").Value = p_objField.Item(HSHFieldname.Item("id").ToString).ToString
                            End If
                        End If
                        collAttributes = Nothing
                    Else
                        ' The recursive call shares the same field table and recordset. Example:
                        ' for path "General" and child "Amount" it selects "General/Amount" again
                        ' from the root.
                        m_UpdateRecordSet(p_objField, p_objXML, p_strNodeName & "/" & xmlCurrentNode.ChildNodes(intCount).Name, p_oRS, p_strTypeTrans)
                    End If
                Next
            Next
            HSHFieldname = Nothing
            xmlListe = Nothing

        Catch ex As Exception
            HSHFieldname = Nothing
            xmlListe = Nothing
            ' WriteStackTrace is shared state. The first error raised carries the stack trace
            ' inside an HTML comment after the [9005] code, and later ones carry only the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9005]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[9005]" & ex.Message)
            End If
        End Try
    End Sub

    'Mutualisable
    Private Sub m_FormatExpField(ByRef p_objRS As Recordset, ByRef p_oValues As REQUESTDATA)
        '^***********************************************************************
        'But : créé une recordset caractérisant le format d'export
        'Entrées : p_objRS : Recordset à retourner.
        '               p_oValues : valeurs de la requête
        '***********************************************************************
        Dim HSHFieldname As New Collections.Hashtable(200)
        Dim XCS_EXPLoad As New XmlDocument
        ' With no resolver, loading the configuration does not fetch external resources such as
        ' DTDs or entities.
        XCS_EXPLoad.XmlResolver = Nothing
        Dim strTypeTrans As String


        Try
            ' A missing TYPETRANS becomes an empty string. That value reaches the Case Else below
            ' and leaves the method.
            If p_oValues.Item("TYPETRANS") Is Nothing Then
                strTypeTrans = ""
            Else
                strTypeTrans = p_oValues.Item("TYPETRANS").ToString
            End If

            ' m_InitField receives the raw numeric code, because strTypeTrans is overwritten by
            ' the attribute key in the Select Case below.
            Call m_InitField(HSHFieldname, strTypeTrans)

            'Create recordset
            p_objRS.CursorType = CursorTypeEnum.adOpenStatic
            p_objRS.CursorLocation = CursorLocationEnum.adUseClientBatch
            ' The recordset is built in memory with no connection. Both BSTR columns are appended
            ' before Open, because fields can only be appended while the recordset is closed.
            p_objRS.Fields.Append("FIELDNAME", DataTypeEnum.adBSTR, 0, FieldAttributeEnum.adFldUnspecified)
            p_objRS.Fields.Append("XMLID", DataTypeEnum.adBSTR, 0, FieldAttributeEnum.adFldUnspecified)
            p_objRS.Open()
            ' Maps the transaction code to the attribute name tested on each configuration
            ' element, and several codes share a key. Example: 20 and 3001 both give mdt, while -2
            ' and -3 both give mdtcompxbe. Any other code exits before the configuration is
            ' loaded, so the recordset is left open with no rows and is neither updated nor
            ' rewound.
            Select Case strTypeTrans
                Case "1" : strTypeTrans = "vt"
                Case "2" : strTypeTrans = "do"
                Case "3" : strTypeTrans = "in"
                Case "4" : strTypeTrans = "co"
                Case "5" : strTypeTrans = "ch"
                Case "6" : strTypeTrans = "pr"
                Case "7" : strTypeTrans = "op"
                Case "0" : strTypeTrans = "ti"
                Case "-5" : strTypeTrans = "ticompxbe"
                Case "20" : strTypeTrans = "mdt"
                Case "3001" : strTypeTrans = "mdt"
                Case "-2" : strTypeTrans = "mdtcompxbe"
                Case "-3" : strTypeTrans = "mdtcompxbe"
                Case "3000" : strTypeTrans = "ics"
                Case "3002" : strTypeTrans = "use"
                Case "-4" : strTypeTrans = "icscompxbe"
                Case Else : Exit Sub
            End Select
            '******Chargement du fichier de configuration******
            XCS_EXPLoad.Load(Exp_ModExpField)

            ' The Beneficiary, Mandat, Ics and Util keys each read a single section.
            If String.Compare(strTypeTrans, "ti") = 0 OrElse
                        String.Compare(strTypeTrans, "ticompxbe") = 0 Then
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Beneficiary", p_objRS, strTypeTrans)
            ElseIf String.Compare(strTypeTrans, "mdt") = 0 OrElse
                        String.Compare(strTypeTrans, "mdtcompxbe") = 0 Then
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Mandat", p_objRS, strTypeTrans)
            ElseIf String.Compare(strTypeTrans, "ics") = 0 OrElse
             String.Compare(strTypeTrans, "icscompxbe") = 0 Then
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Ics", p_objRS, strTypeTrans)
            ElseIf String.Compare(strTypeTrans, "use") = 0 Then
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Util", p_objRS, strTypeTrans)
            Else
                ' Every other key reads these general sections in this fixed order. Each section's
                ' rows follow those of the previous one, so the recordset follows the
                ' configuration layout section by section.
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "General", p_objRS, strTypeTrans)
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Parties", p_objRS, strTypeTrans)
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Transfer", p_objRS, strTypeTrans)
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Payment_advice", p_objRS, strTypeTrans)
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Instructions", p_objRS, strTypeTrans)
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Financing", p_objRS, strTypeTrans)
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Declaration", p_objRS, strTypeTrans)
                m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Invoices_list", p_objRS, strTypeTrans)

                ' The Remittance section is added only when the request carries a non-empty
                ' typetransact value.
                If p_oValues.Item("typetransact") IsNot Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("typetransact").ToString) Then
                    m_UpdateRecordSet(HSHFieldname, XCS_EXPLoad, "Remittance", p_objRS, strTypeTrans)
                End If
            End If
            ' Update saves the last row added with AddNew, and MoveFirst hands the recordset back
            ' positioned on its first row.
            p_objRS.Update()
            p_objRS.MoveFirst()

            HSHFieldname = Nothing
            XCS_EXPLoad = Nothing
        Catch ex As Exception
            HSHFieldname = Nothing
            XCS_EXPLoad = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' Same reporting scheme as the other methods, under code 9004.
                RaiseComException("[9004]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[9004]" & ex.Message)
            End If
        End Try

    End Sub

    'Mutualisable
    Private Sub m_GetFactVir(ByVal p_strField As String, ByVal p_strConstraint As String, ByVal p_strRemiseTab As String,
                            ByVal p_strRemiseWhere As String, ByVal p_strRemiseOrder As String, ByRef p_hwdXmlFile As StreamWriter,
                            ByRef p_HashXmlId As Collections.Hashtable, ByVal p_strVirType As String, ByRef p_oCmd As Command)
        '^********************************************************************************
        'Stocke dans le fichier XML tous les champs de la table FACT_VIRCOM
        'Entrées : p_strField : champs à exporter
        '          p_strConstraint : contraintes de la requete SQL
        '          p_strRemiseTab : table(s) issue(s) de la contrainte UPLOAD ou LIST
        '          p_strRemiseWhere : clause WHERE issue(s) de la contrainte UPLOAD ou LIST
        '          p_strRemiseOrder : clause ORDER issue(s) de la contrainte UPLOAD ou LIST
        '          p_hwdXmlFile : fichier XML à remplir
        '          p_HashXmlId : Contient l'id XML de chaque champ(Nom 'BD','ID XML')
        '          p_strVirType : type transaction
        '*********************************************************************************
        Dim recResult As Recordset = Nothing
        ' Writes one factvircom block to the open stream for the rows returned by the query that
        ' matches the transfer type. Column numbers come from p_HashXmlId.
        Dim intCount As Integer
        Dim strSQL As String = Nothing

        Try

            ' The type codes tested here are the raw TYPETRANS values, not the keys used by
            ' m_FormatExpField. Each builder receives the field list, the constraint, the
            ' remittance clauses and 0 as its third argument. Only the opposition builder also
            ' receives the Command.
            If String.Compare(p_strVirType, "4") = 0 Then 'Virement sepa communautaire
                strSQL = m_GetSqlVircom(p_strField, p_strConstraint, 0, p_strRemiseTab, p_strRemiseWhere, p_strRemiseOrder)
            ElseIf String.Compare(p_strVirType, "1") = 0 Then 'Virement compte à compte
                strSQL = m_GetSqlVircpteacpte(p_strField, p_strConstraint, 0, p_strRemiseTab, p_strRemiseWhere, p_strRemiseOrder)
            ElseIf String.Compare(p_strVirType, "2") = 0 Then 'virement multidevise
                strSQL = m_GetSqlVirdom(p_strField, p_strConstraint, 0, p_strRemiseTab, p_strRemiseWhere, p_strRemiseOrder)
            ElseIf String.Compare(p_strVirType, "3") = 0 Then 'virement international
                strSQL = m_GetSqlVirint(p_strField, p_strConstraint, 0, p_strRemiseTab, p_strRemiseWhere, p_strRemiseOrder)
            ElseIf String.Compare(p_strVirType, "5") = 0 Then 'Chèque
                strSQL = m_GetSqlChq(p_strField, p_strConstraint, 0, p_strRemiseTab, p_strRemiseWhere, p_strRemiseOrder)
            ElseIf String.Compare(p_strVirType, "7") = 0 Then 'Opposition
                strSQL = m_GetSqlOp(p_strField, p_strConstraint, 0, p_strRemiseTab, p_strRemiseWhere, p_strRemiseOrder, p_oCmd)
            End If
            ' The query runs through the caller's Command, so its connection is reused.
            p_oCmd.CommandText = strSQL
            recResult = p_oCmd.Execute()
            ' Nothing is written when the query returns no rows, not even the empty wrapper.
            ' Whatever reads the file must therefore accept that the block may be absent.
            If Not recResult.EOF Then
                p_hwdXmlFile.Write("<factvircom><rows>")
                Do While Not recResult.EOF
                    p_hwdXmlFile.Write("<row>")
                    ' Columns are written in recordset order. IDTRSVIR always gets XML id 2, and
                    ' IDREMISE is read but not written. Every other column takes its id from
                    ' p_HashXmlId by the column name as returned, and the Hashtable lookup is
                    ' case-sensitive. A name with no entry makes ToString fail and ends in error
                    ' 9006. Example: IDTRSVIR=15 and LIBELLE="Rent", with LIBELLE mapped to 7,
                    ' give <row><col i="2"><![CDATA[15]]></col><col
                    ' i="7"><![CDATA[Rent]]></col></row>.
                    For intCount = 0 To recResult.Fields.Count - 1
                        If (String.Compare(recResult.Fields(intCount).Name.ToUpper(), "IDTRSVIR") = 0) Then
                            p_hwdXmlFile.Write("<col i=""2""><![CDATA[" & recResult.Fields(intCount).Value.ToString & "]]></col>")
                        ElseIf String.Compare(recResult.Fields(intCount).Name.ToUpper(), "IDREMISE") = 0 Then
                        Else
                            p_hwdXmlFile.Write("<col i=""" & p_HashXmlId.Item(recResult.Fields(intCount).Name).ToString & """><![CDATA[" & recResult.Fields(intCount).Value.ToString & "]]></col>")
                        End If
                    Next
                    p_hwdXmlFile.Write("</row>")
                    recResult.MoveNext()
                Loop
                p_hwdXmlFile.Write("</rows></factvircom>")
            End If
            ' The recordset is closed on success. On failure it is passed to FreeDbContext instead
            ' before the error is reported.
            recResult.Close()
            recResult = Nothing
            strSQL = Nothing
        Catch ex As Exception
            strSQL = Nothing
            FreeDbContext(recResult, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' Same reporting scheme as the other methods, under code 9006.
                RaiseComException("[9006]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[9006]" & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Return SQL for FCTVIR table
    ''' </summary>
    ''' <param name="p_strFieldVircom1">Contains Result</param>
    ''' <param name="p_strFieldVircom2">Contains Sub Request</param>
    ''' <param name="p_strIdRemise">Remittance Id</param>
    ''' <param name="p_strField">Fields to split</param>
    Private Sub m_InitSqlField(ByRef p_strFieldVircom1 As StringBuilder, ByRef p_strFieldVircom2 As StringBuilder, ByVal p_strIdRemise As String,
                        ByVal p_strField As String)

        ' Routes each requested column to one of two StringBuilders. The FACT_VIRCOM columns
        ' tested below go to p_strFieldVircom2, and every other column goes to p_strFieldVircom1,
        ' each list joined by commas without spaces. The builders are appended to, never cleared,
        ' so any text already in them is kept and joined with a comma.
        Try
            ' The separator must be exactly space-comma-space, so an item written "A,B" stays one
            ' item.
            Dim strCurField() As String = Regex.Split(p_strField, " , ")
            Dim intCount As Integer

            For intCount = 0 To strCurField.GetLength(0) - 1
                ' Matching is exact and case-sensitive, so a lowercase name or an extra space
                ' sends the item to p_strFieldVircom1. DATESAIS and DATEECH are recognised bare
                ' and in their SQL Server convert, Oracle TO_CHAR and MySQL DATE_FORMAT forms. The
                ' MONTANTFACTURE minus MONTANTPAYE difference is recognised only under the alias
                ' GAP.
                If strCurField(intCount) = "FACT_VIRCOM.TYPE" Then
                    ' The length test avoids a leading comma, and every branch below repeats the
                    ' same join.
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "FACT_VIRCOM.TYPE_XML" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "FACT_VIRCOM.TYPEPAYE_XML" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "FACT_VIRCOM.LIBELLE" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "FACT_VIRCOM.SIGNE" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "FACT_VIRCOM.REFINTERNE" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "FACT_VIRCOM.REFBENEF" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "FACT_VIRCOM.NUMDOC" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "convert(varchar,FACT_VIRCOM.DATESAIS,103) AS DATESAIS" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "TO_CHAR(FACT_VIRCOM.DATESAIS, 'DD/MM/YYYY') AS DATESAIS" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "DATE_FORMAT(FACT_VIRCOM.DATESAIS, '%d/%m/%Y') AS DATESAIS" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf (strCurField(intCount) = "FACT_VIRCOM.DATESAIS") Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "convert(varchar,FACT_VIRCOM.DATEECH,103) AS DATEECH" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "TO_CHAR(FACT_VIRCOM.DATEECH, 'DD/MM/YYYY') AS DATEECH" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "DATE_FORMAT(FACT_VIRCOM.DATEECH, '%d/%m/%Y') AS DATEECH" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf (strCurField(intCount) = "FACT_VIRCOM.DATEECH") Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf (strCurField(intCount) = "FACT_VIRCOM.MONTANTPAYE") Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf (strCurField(intCount) = "FACT_VIRCOM.CURRENCY_AMOUNT") Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf (strCurField(intCount) = "FACT_VIRCOM.MONTANTFACTURE") Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf (strCurField(intCount) = "(FACT_VIRCOM.MONTANTFACTURE - FACT_VIRCOM.MONTANTPAYE) AS GAP") Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf (strCurField(intCount) = "FACT_VIRCOM.JUSTIFICATION") Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                ElseIf strCurField(intCount) = "FACT_VIRCOM.ADD_INFO" Then
                    If p_strFieldVircom2.Length = 0 Then
                        p_strFieldVircom2.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom2.Append(",")
                        p_strFieldVircom2.Append(strCurField(intCount))
                    End If
                Else
                    ' Any unrecognised item ends up here. This includes the single empty string
                    ' that Regex.Split returns for an empty p_strField, and appending it leaves
                    ' the builder empty.
                    If p_strFieldVircom1.Length = 0 Then
                        p_strFieldVircom1.Append(strCurField(intCount))
                    Else
                        p_strFieldVircom1.Append(",")
                        p_strFieldVircom1.Append(strCurField(intCount))
                    End If
                End If
            Next
            ' p_strIdRemise and VIR.IDTRSVIR are always added to p_strFieldVircom1. They are added
            ' to p_strFieldVircom2 only when it already holds a column, so an empty second list
            ' stays empty. Example: "A , FACT_VIRCOM.TYPE , B" with id "R.IDREMISE" gives
            ' "A,B,R.IDREMISE,VIR.IDTRSVIR" and "FACT_VIRCOM.TYPE,R.IDREMISE,VIR.IDTRSVIR".
            If Not String.IsNullOrEmpty(p_strIdRemise) Then
                If p_strFieldVircom1.Length = 0 Then
                    p_strFieldVircom1.Append(p_strIdRemise)
                    p_strFieldVircom1.Append(",VIR.IDTRSVIR")
                Else
                    p_strFieldVircom1.Append(",")
                    p_strFieldVircom1.Append(p_strIdRemise)
                    p_strFieldVircom1.Append(",VIR.IDTRSVIR")
                End If
                If p_strFieldVircom2.Length <> 0 Then
                    p_strFieldVircom2.Append(",")
                    p_strFieldVircom2.Append(p_strIdRemise)
                    p_strFieldVircom2.Append(",VIR.IDTRSVIR")
                End If
            Else
                ' Without a remittance id only VIR.IDTRSVIR is added. For an empty field list,
                ' p_strFieldVircom1 therefore becomes just "VIR.IDTRSVIR".
                If p_strFieldVircom1.Length = 0 Then
                    p_strFieldVircom1.Append("VIR.IDTRSVIR")
                Else
                    p_strFieldVircom1.Append(",VIR.IDTRSVIR")
                End If
                If p_strFieldVircom2.Length <> 0 Then
                    p_strFieldVircom2.Append(",VIR.IDTRSVIR")
                End If
            End If
        Catch ex As Exception
            ' Same reporting scheme as the other methods, under code 9009.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9009]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[9009]" & ex.Message)
            End If
        End Try
    End Sub

#End Region

End Class
