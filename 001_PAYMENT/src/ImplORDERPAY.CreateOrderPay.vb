' Displays and records payment orders held in the ORDERPAYDATA table, with their invoice lines in
' ORDERPAYFACT, by building SQL text and running it through ADODB. Both public methods first load
' an XML field-map file, whose /page/tab/fields/f/db nodes pair a database column name with a form
' input name. ImplDisplayOrderPay selects the mapped columns for one id and returns a <values>
' document, calling m_GetLabelValue on each column to add readable labels from lookup tables.
' ImplCreateOrderPay builds an INSERT from the request values and reads the new id back. Inside
' one transaction it then updates the status table and calls m_CreateFact for the invoices. Errors
' are raised again through RaiseComException with a numeric prefix, and the shared WriteStackTrace
' flag decides whether the stack trace is added.
Imports System.Xml
Imports ADODB
Imports System.Runtime.InteropServices
Imports System.Text
Imports SERVEROBRLib
Imports Sage.Eb.Sync.Data

Partial Public Class ImplORDERPAY
    Inherits BASE

    ''' <summary>
    ''' Adds a label item to p_strXml for a small set of column names, by querying a lookup table
    ''' with the field's value. Any other column name adds nothing, and so does an empty lookup
    ''' result. It reuses the caller's command, so that command's CommandText is replaced on every
    ''' matching call.
    ''' </summary>
    Private Sub m_GetLabelValue(ByRef p_oCmd As Command, ByRef p_strXml As System.Text.StringBuilder, ByRef p_oField As Field)
        Dim l_strSql As New System.Text.StringBuilder("", 512)
        Dim l_oRs As Recordset = Nothing
        Try

            ' The name is upper-cased before the compare, so a column returned as "donordre" still
            ' matches.
            If String.Compare(p_oField.Name.ToUpper, "DONORDRE") = 0 Then
                l_strSql.Append("SELECT NOM FROM ENTITE WHERE VPNAME = '")
                ' Single quotes are doubled so the value stays inside the SQL string literal, e.g.
                ' A'B becomes A''B.
                l_strSql.Append(p_oField.Value.ToString.Replace("'", "''"))
                l_strSql.Append("'")
                p_oCmd.CommandText = l_strSql.ToString
                l_oRs = p_oCmd.Execute
                If Not l_oRs.EOF Then
                    p_strXml.Append("<item name=""APPLICANT_LABEL""><![CDATA[")
                    p_strXml.Append(l_oRs.Fields("NOM").Value.ToString)
                    p_strXml.Append("]]></item>")
                End If
            ElseIf String.Compare(p_oField.Name.ToUpper, "PAYEUR") = 0 Then
                l_strSql.Append("SELECT NOM FROM ENTITE WHERE VPNAME = '")
                l_strSql.Append(p_oField.Value.ToString.Replace("'", "''"))
                l_strSql.Append("'")
                p_oCmd.CommandText = l_strSql.ToString
                l_oRs = p_oCmd.Execute
                If Not l_oRs.EOF Then
                    p_strXml.Append("<item name=""PAYOR_LABEL""><![CDATA[")
                    p_strXml.Append(l_oRs.Fields("NOM").Value.ToString)
                    p_strXml.Append("]]></item>")
                End If
            ElseIf String.Compare(p_oField.Name.ToUpper, "IDCAT") = 0 Then
                l_strSql.Append("SELECT LIBELLE FROM CAT_TRANS_PAY WHERE IDCAT = ")
                ' The IDCAT value is appended without quotes, so the comparison is numeric.
                l_strSql.Append(p_oField.Value.ToString)
                p_oCmd.CommandText = l_strSql.ToString
                l_oRs = p_oCmd.Execute
                If Not l_oRs.EOF Then
                    p_strXml.Append("<item name=""CATEGTRANS_LABEL""><![CDATA[")
                    p_strXml.Append(l_oRs.Fields("LIBELLE").Value.ToString)
                    p_strXml.Append("]]></item>")
                End If
            ElseIf String.Compare(p_oField.Name.ToUpper, "ACCT_FROM") = 0 Then
                ' Manage the orderAccountPAY field
                l_strSql.Append("select CPTE.COMPTE,CPTE.LIBELLE,DEVISE.TYPE_DEVISE" & _
                                " from CPTE,DEVISE where CPTE.DEVISE=DEVISE.DEVISE AND CPTE.COMPTE = N'")
                ' The N prefix makes the account number a Unicode string literal.
                l_strSql.Append(p_oField.Value.ToString.Replace("'", "''"))
                l_strSql.Append("'")
                p_oCmd.CommandText = l_strSql.ToString
                l_oRs = p_oCmd.Execute
                If Not l_oRs.EOF Then
                    ' Builds the label as LIBELLE - (COMPTE TYPE_DEVISE). For example LIBELLE
                    ' "Main ", COMPTE "123" and TYPE_DEVISE "EUR" give "Main - (123 EUR)". Only
                    ' the first two values are trimmed.
                    p_strXml.Append("<item name=""OBX_ACCOUNT_LABEL""><![CDATA[")
                    p_strXml.Append(l_oRs.Fields("LIBELLE").Value.ToString.Trim)
                    p_strXml.Append(" - (")
                    p_strXml.Append(l_oRs.Fields("COMPTE").Value.ToString.Trim)
                    p_strXml.Append(" ")
                    p_strXml.Append(l_oRs.Fields("TYPE_DEVISE").Value.ToString)
                    p_strXml.Append(")")
                    p_strXml.Append("]]></item>")
                End If
            ElseIf String.Compare(p_oField.Name.ToUpper, "BENEF_NAME") = 0 Then
                ' The beneficiary is looked up under Entity_Name when CP_Type is 1 and under
                ' CP_Name otherwise. Both names are escaped the same way.
                If CP_Type = 1 Then
                    l_strSql.Append("select BENEF.BENEF_NAME,BENEF.BENEF_LABEL from BENEF where BENEF.BENEF_NAME = N'")
                    l_strSql.Append(p_oField.Value.ToString.Replace("'", "''"))
                    l_strSql.Append("' AND BENEF.VPNAME = '")
                    l_strSql.Append(Entity_Name.Replace("'", "''"))
                    l_strSql.Append("'")
                Else
                    l_strSql.Append("select BENEF.BENEF_NAME,BENEF.BENEF_LABEL from BENEF where BENEF.BENEF_NAME = N'")
                    l_strSql.Append(p_oField.Value.ToString.Replace("'", "''"))
                    l_strSql.Append("' AND BENEF.VPNAME = '")
                    l_strSql.Append(CP_Name.Replace("'", "''"))
                    l_strSql.Append("'")
                End If
                p_oCmd.CommandText = l_strSql.ToString
                l_oRs = p_oCmd.Execute
                If Not l_oRs.EOF Then
                    p_strXml.Append("<item name=""BENEF_NAME_LABEL""><![CDATA[")
                    p_strXml.Append(l_oRs.Fields("BENEF_NAME").Value.ToString)
                    p_strXml.Append(" - ")
                    p_strXml.Append(l_oRs.Fields("BENEF_LABEL").Value.ToString)
                    p_strXml.Append("]]></item>")
                End If
            ElseIf String.Compare(p_oField.Name.ToUpper, "PAYE") = 0 Then
                ' This is the same beneficiary lookup as for BENEF_NAME, but its result is emitted
                ' as PAYE_LABEL.
                If CP_Type = 1 Then
                    l_strSql.Append("select BENEF.BENEF_NAME,BENEF.BENEF_LABEL from BENEF where BENEF.BENEF_NAME = N'")
                    l_strSql.Append(p_oField.Value.ToString.Replace("'", "''"))
                    l_strSql.Append("' AND BENEF.VPNAME = '")
                    l_strSql.Append(Entity_Name.Replace("'", "''"))
                    l_strSql.Append("'")
                Else
                    l_strSql.Append("select BENEF.BENEF_NAME,BENEF.BENEF_LABEL from BENEF where BENEF.BENEF_NAME = N'")
                    l_strSql.Append(p_oField.Value.ToString.Replace("'", "''"))
                    l_strSql.Append("' AND BENEF.VPNAME = '")
                    l_strSql.Append(CP_Name.Replace("'", "''"))
                    l_strSql.Append("'")
                End If
                p_oCmd.CommandText = l_strSql.ToString
                l_oRs = p_oCmd.Execute
                If Not l_oRs.EOF Then
                    p_strXml.Append("<item name=""PAYE_LABEL""><![CDATA[")
                    p_strXml.Append(l_oRs.Fields("BENEF_NAME").Value.ToString)
                    p_strXml.Append(" - ")
                    p_strXml.Append(l_oRs.Fields("BENEF_LABEL").Value.ToString)
                    p_strXml.Append("]]></item>")
                End If
            End If
            ' l_oRs is still Nothing here when the field name matched no branch.
            FreeDbContext(l_oRs, Nothing, Nothing, 0)
            l_strSql = Nothing
            Return
        Catch Exc As Exception
            l_strSql = Nothing
            FreeDbContext(l_oRs, Nothing, Nothing, 0)
            ' The first error raised while WriteStackTrace is clear carries its stack trace inside
            ' an XML comment marker, and it sets the flag. When this raise reaches
            ' ImplDisplayOrderPay's catch, the [16023] error raised there finds the flag set and
            ' carries only the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16024] " + Exc.Message + "<!--" + Exc.StackTrace + "-->")
            Else
                RaiseComException("[16024] " + Exc.Message)
            End If
        End Try
    End Sub

    '*************************************************************************************
    'Name: ImplDisplayOrderPay
    'Inputs: the payment id
    'Returns: 
    'Description: Retrieves the information about the order to pay to be displayed on the 
    'Screen
    '*************************************************************************************
    Public Function ImplDisplayOrderPay(ByVal p_strIdVir As String, ByVal p_strFileData As String) As String
        ' On success it returns a <values> document: a CURRENCY val, then for each mapped column a
        ' value item followed by any label item from m_GetLabelValue.
        Dim l_strReturn As String = ""
        Dim l_strXml As New System.Text.StringBuilder("", 1024)
        Dim l_strSql As New System.Text.StringBuilder("", 1024)
        Dim l_strContent As New System.Text.StringBuilder("", 512)
        Dim l_oDoc As XmlDocument = New XmlDocument
        Dim l_oSelectNodes As XmlNodeList
        Dim l_oCnx As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_intCount As Integer
        Dim l_intIndex As Integer
        Dim l_strTmp As String
        Dim l_strDbInput As String
        Dim l_strInput As String
        Dim objcur As SERVEROBRLib.currency = New SERVEROBRLib.currency
        Dim l_oTableTagCorrespondance As New System.Collections.Hashtable(15)
        Try
            ' p_strFileData goes to XmlDocument.Load, so it is a path or URL to the map file, not
            ' XML text.
            l_oDoc.Load(p_strFileData)
            l_oSelectNodes = l_oDoc.SelectNodes("/page/tab/fields/f/db")
            l_intCount = l_oSelectNodes.Count
            l_intIndex = 1

            ' Each db node's text is a column name and its input attribute is the output item
            ' name. Hashtable.Add throws on a repeated column name, and a missing input attribute
            ' makes InnerText throw. Either way the whole call fails.
            For Each item As XmlNode In l_oSelectNodes
                l_strTmp = item.SelectSingleNode(".").InnerText
                l_strInput = item.SelectSingleNode("@input").InnerText
                l_oTableTagCorrespondance.Add(l_strTmp, l_strInput)
                l_strContent.Append(l_strTmp)
                ' The comma goes between names only, so three nodes A, B and C give "A,B,C".
                If l_intIndex < l_intCount Then
                    l_strContent.Append(",")
                End If
                l_intIndex += 1
            Next

            l_oDoc = Nothing
            l_oSelectNodes = Nothing
            ' On initialise les objets ADO
            InitCommand(l_oCmd, True)
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi, "", "", -1)
            InitConnection(l_oCnx)
            l_oCmd.ActiveConnection = l_oCnx
            l_strSql.Append("select ")
            l_strSql.Append(l_strContent.ToString)
            l_strSql.Append(" from ORDERPAYDATA where idtrsvir = ")
            ' Long.Parse throws FormatException on a non-numeric id before any query runs, so only
            ' the parsed number reaches the SQL.
            l_strSql.Append(Long.Parse(p_strIdVir))
            l_oCmd.CommandText = l_strSql.ToString
            l_oRs = l_oCmd.Execute
            'To add the currency list
            l_strXml.Append("<values>")
            l_strXml.Append("<val name=""CURRENCY""><![CDATA[")
            ' The currency list is emitted whether or not a row is found.
            l_strXml.Append(objcur.GetIsoSmallHtmlList(CUInt(GetThreadLocale()), ""))
            l_strXml.Append("]]></val>")
            ' Only the first row is read. When the id does not exist, the result holds just the
            ' currency list.
            If Not l_oRs.EOF Then
                For l_intIndex = 0 To l_oRs.Fields.Count - 1
                    'We browse all the fields
                    l_strDbInput = l_oTableTagCorrespondance.Item(l_oRs.Fields(l_intIndex).Name.ToUpper).ToString
                    If Not String.IsNullOrEmpty(l_strDbInput) Then
                        l_strXml.Append("<item name=""")
                        l_strXml.Append(l_strDbInput)
                        l_strXml.Append("""><![CDATA[")
                        ' Timestamp columns show month first for the US English locale and day
                        ' first for every other locale, with no time part.
                        If l_oRs.Fields(l_intIndex).Type = DataTypeEnum.adDBTimeStamp Then
                            If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                                l_strXml.Append(CType(l_oRs.Fields(l_intIndex).Value, Date).ToString("MM/dd/yyyy"))
                            Else
                                l_strXml.Append(CType(l_oRs.Fields(l_intIndex).Value, Date).ToString("dd/MM/yyyy"))
                            End If

                        ElseIf l_oRs.Fields(l_intIndex).Name = "AMOUNT" Then
                            ' AMOUNT is formatted with the CURRENCY_AMOUNT column of the same row,
                            ' so that column must also be in the map or the Fields lookup throws.
                            ' The amount is rounded to 3 decimals first, e.g. 12.34567 becomes
                            ' 12.346.
                            l_strXml.Append(FormatISOAmount(l_oRs.Fields("CURRENCY_AMOUNT").Value.ToString, Math.Round(AmountToDbl(l_oRs.Fields("AMOUNT").Value.ToString), 3)))
                        Else
                            l_strXml.Append(l_oRs.Fields(l_intIndex).Value.ToString)
                        End If
                        l_strXml.Append("]]></item>")
                        'We add the label of code
                        m_GetLabelValue(l_oCmd, l_strXml, l_oRs.Fields(l_intIndex))
                    End If
                Next
            End If
            l_strXml.Append("</values>")
            ' The recordset is closed before the connection. Nothing is closed by hand in the
            ' catch, where FreeDbContext gets all three objects.
            l_oRs.Close()
            l_oRs = Nothing
            l_oCmd = Nothing
            l_oCnx.Close()
            l_oCnx = Nothing
            objcur = Nothing
            l_oTableTagCorrespondance = Nothing
            l_strReturn = l_strXml.ToString
        Catch e As Exception
            l_oDoc = Nothing
            l_oSelectNodes = Nothing
            objcur = Nothing
            OBJCUR = Nothing
            l_oTableTagCorrespondance = Nothing
            ' 0 is passed as the transaction level because this method never begins a transaction.
            FreeDbContext(l_oRs, l_oCmd, l_oCnx, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16023]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[16023]" + e.Message)
            End If
        End Try
        Return l_strReturn
    End Function
    '*************************************************************************************
    'Name: m_CreateFact()
    'Inputs: the object values 
    '        the idTrs
    'Returns: 
    'Description: add the fact values in the ORDERPAYFACT table 
    '*************************************************************************************
    Private Sub m_CreateFact(ByRef p_objValues As REQUESTDATA, ByRef p_oCmd As Command, ByVal p_lngIdVir As Long)
        Dim l_strSql As New System.Text.StringBuilder("", 1024)
        Dim l_intTmp As Integer
        Dim l_strDbValue As String
        Dim l_strKey As String
        Try
            l_strSql.Append("delete from ORDERPAYFACT where IDTRSVIR=")
            l_strSql.Append(p_lngIdVir)
            p_oCmd.CommandText = l_strSql.ToString
            ' The builder is emptied once CommandText holds the text, so the first INSERT starts
            ' from an empty buffer.
            l_strSql.Remove(0, l_strSql.Length)
            p_oCmd.Execute(Options:=ExecuteOptionEnum.adExecuteNoRecords)
            Dim l_lngNbFact As Integer
            ' CType throws on a non-numeric count, and the error is raised as [16025].
            l_lngNbFact = CType(p_objValues.Item("NBFACTURE").ToString, Integer)
            For l_intTmp = 1 To l_lngNbFact
                'Manage the insertion of the invoice, we insert in ORDERPAYFACT
                'table
                l_strSql.Append("insert into ORDERPAYFACT (IDTRSVIR,NUMLIGFACT,VUNAME,VPNAME,TYPE,LIBELLE,SIGNE,REFINTERNE,REFBENEF,DATESAIS,MONTANTPAYE,MONTANTFACTURE,JUSTIFICATION,TYPE_XML,TYPEPAYE_XML,ADD_INFO) values (")
                l_strSql.Append(p_lngIdVir)
                'Continue the string
                l_strSql.Append(",")
                l_strSql.Append(l_intTmp)
                l_strSql.Append(",'")
                l_strSql.Append(User_Name.Replace("'", "''"))
                l_strSql.Append("','")
                l_strSql.Append(Entity_Name.Replace("'", "''"))
                l_strSql.Append("',")
                ' Type
                l_strKey = "TYPEINVOICE_" & l_intTmp.ToString
                ' Missing numeric keys default to "0" and missing text keys to "". A present but
                ' non-numeric TYPEINVOICE or SIGNE value makes Long.Parse throw.
                If p_objValues.Item(l_strKey) Is Nothing Then
                    l_strDbValue = "0"
                Else
                    l_strDbValue = p_objValues.Item(l_strKey).ToString
                End If
                l_strSql.Append(Long.Parse(l_strDbValue))
                l_strSql.Append(",N'")
                ' libelle
                l_strKey = "FACTTEXTELIBRE_" & l_intTmp.ToString
                If p_objValues.Item(l_strKey) Is Nothing Then
                    l_strDbValue = ""
                Else
                    l_strDbValue = p_objValues.Item(l_strKey).ToString
                End If
                l_strSql.Append(l_strDbValue.Replace("'", "''"))
                l_strSql.Append("',")
                ' Sign
                l_strKey = "SIGNE_" & l_intTmp.ToString
                If p_objValues.Item(l_strKey) Is Nothing Then
                    l_strDbValue = "0"
                Else
                    l_strDbValue = p_objValues.Item(l_strKey).ToString
                End If
                l_strSql.Append(Long.Parse(l_strDbValue))
                l_strSql.Append(",N'")
                ' Ref cder
                l_strKey = "REFINTERNE_" & l_intTmp.ToString
                If p_objValues.Item(l_strKey) Is Nothing Then
                    l_strDbValue = ""
                Else
                    l_strDbValue = p_objValues.Item(l_strKey).ToString
                End If
                l_strSql.Append(l_strDbValue.Replace("'", "''"))
                l_strSql.Append("',N'")
                ' Ref benef
                l_strKey = "REFBENEF_" & l_intTmp.ToString
                If p_objValues.Item(l_strKey) Is Nothing Then
                    l_strDbValue = ""
                Else
                    l_strDbValue = p_objValues.Item(l_strKey).ToString
                End If
                l_strSql.Append(l_strDbValue.Replace("'", "''"))
                l_strSql.Append("',")
                'Date  fact
                l_strKey = "DATEFACT_" & l_intTmp.ToString
                ' DATEFACT_n has no default, so a missing key makes ToString throw.
                l_strDbValue = p_objValues.Item(l_strKey).ToString
                ' The date is read from the thread locale's order with '/' separators and written
                ' again as MM/dd/yyyy before FormatValue handles it as a DATE.
                l_strDbValue = CStrToDate(l_strDbValue, GetThreadLocale(), "/"c).ToString("MM/dd/yyyy")
                FormatValue(l_strDbValue, "DATE")
                l_strSql.Append(l_strDbValue)
                l_strSql.Append(",")
                ' montant rgl
                l_strKey = "MONTANTPAYE_" & l_intTmp.ToString
                ' MONTANTPAYE_n also has no default, and AmountToSql turns the form amount into
                ' its SQL text.
                l_strDbValue = p_objValues.Item(l_strKey).ToString
                l_strDbValue = AmountToSql(l_strDbValue)
                l_strSql.Append(l_strDbValue)
                'montant  dev fact
                l_strSql.Append(",")
                'rate 
                l_strSql.Append("0,0,'")
                'TYPE_XML
                l_strKey = "TYPEXMLINVOICE_" & l_intTmp.ToString
                If p_objValues.Item(l_strKey) Is Nothing Then
                    l_strDbValue = ""
                Else
                    l_strDbValue = p_objValues.Item(l_strKey).ToString
                End If
                l_strSql.Append(l_strDbValue.Replace("'", "''"))
                l_strSql.Append("',N'")
                'TYPEPAYE_XML
                l_strKey = "TYPEXMLPAYEEINVOICE_" & l_intTmp.ToString
                If p_objValues.Item(l_strKey) Is Nothing Then
                    l_strDbValue = ""
                Else
                    l_strDbValue = p_objValues.Item(l_strKey).ToString
                End If
                l_strSql.Append(l_strDbValue.Replace("'", "''"))
                l_strSql.Append("',N'")
                'ADD_INFO
                l_strKey = "ADDINFO_" & l_intTmp.ToString
                If p_objValues.Item(l_strKey) Is Nothing Then
                    l_strDbValue = ""
                Else
                    l_strDbValue = p_objValues.Item(l_strKey).ToString
                End If
                l_strSql.Append(l_strDbValue.Replace("'", "''"))
                l_strSql.Append("')")
                p_oCmd.CommandText = l_strSql.ToString
                ' Clearing the builder after taking the text lets each iteration build its INSERT
                ' from empty.
                l_strSql.Remove(0, l_strSql.Length)
                p_oCmd.Execute(Options:=ExecuteOptionEnum.adExecuteNoRecords)
            Next
            l_strSql = Nothing
        Catch Exc As Exception
            l_strSql = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16025]" + Exc.Message + "<!--" + Exc.StackTrace + "-->")
            Else
                RaiseComException("[16025]" + Exc.Message)
            End If
        End Try
    End Sub
    '*************************************************************************************
    'Name: ImplCreateOrderPay
    'Inputs: The object values, the label correspondance file
    'Returns: The result of the insertion of the Order to Pay
    'Description: Records the order to pay and its invoices in the database
    '*************************************************************************************
    Public Function ImplCreateOrderPay(ByRef p_objValues As REQUESTDATA, ByVal p_strFileData As String) As String
        Dim l_strXmlReturn As New System.Text.StringBuilder("", 512)
        Dim l_strSql As New System.Text.StringBuilder("", 1024)
        Dim l_strTagContent As New System.Text.StringBuilder("", 512)
        Dim l_strVal As New System.Text.StringBuilder("", 512)
        Dim l_strReturn As String = ""
        Dim l_oDoc As XmlDocument = New XmlDocument
        Dim l_oSelectNodes As XmlNodeList
        Dim l_strInput As String
        Dim l_strType As String
        Dim l_strTmp As String
        Dim l_strXmlTmp As String
        Dim l_strRecTbl As String
        Dim l_strSender As String
        Dim l_strRandom As String
        Dim l_strDate As String
        Dim l_strContent As String
        Dim l_oCnx As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_intCount As Integer
        Dim l_intIndex As Integer
        Dim l_lngIdVir As Long
        Dim l_intTrans As Integer = 0
        Dim l_rDbDate As Date
        Try
            ' The report root opens now, and items for the echoed fields are added to it during
            ' the mapping loop.
            l_strXmlReturn.Append("<rpt>")
            l_oDoc.Load(p_strFileData)
            l_oSelectNodes = l_oDoc.SelectNodes("/page/tab/fields/f/db")
            l_intCount = l_oSelectNodes.Count
            l_intIndex = 1
            l_strDate = ""
            l_strRandom = ""
            'The m_SetHiddenValue will also return l_strDate an l_strRandom which
            'will allow us, in combination with the ORDERPAY table,
            'to find the next unique ID
            For Each item As XmlNode In l_oSelectNodes
                'Retrieve the xml node for one entry
                'We set the input name
                l_strInput = item.SelectSingleNode("@input").InnerText
                'We get the field type. This can be useful for the string-value
                'At this point, all the XML field which have to be recorded in
                'the database are handled in this section of the code.
                'For example:
                'the date will be converted from string "dd/MM/yyyy" to date format
                l_strType = item.SelectSingleNode("@type").InnerText
                ' The db node's rpt attribute is the request key whose value is echoed into the
                ' report.
                l_strRecTbl = item.SelectSingleNode("@rpt").InnerText
                'Retrieve the name of the field in the input table
                l_strTmp = item.SelectSingleNode(".").InnerText

                'Get the default value if not populated
                l_strXmlTmp = item.SelectSingleNode("./../@v").InnerText
                ' The parent f node's rpt attribute set to "1" turns on that echo, and its pk
                ' attribute decides whether the column is written.
                l_strSender = item.SelectSingleNode("./../@rpt").InnerText
                Dim l_strIsPrimary As String
                l_strIsPrimary = item.SelectSingleNode("./../@pk").InnerText

                ' The value is reset for each node, so a hidden field that m_SetHiddenValue leaves
                ' unset becomes "" rather than the previous field's value.
                l_strContent = ""
                'we look to see if it is mappable in database, if not we don't look for it
                If String.Compare(l_strIsPrimary, "0") = 0 Then
                    'Retrieve the current value of the field, if there is no value
                    '(i.e. value is hidden in HTML form, then retrieve the default value)

                    If String.Compare(l_strXmlTmp, "0") = 0 Then
                        'We don't look for values... let's find out if it is
                        'the date or the random
                        m_SetHiddenValue(l_strContent, l_strTmp, l_strDate, l_strRandom)
                    Else
                        'We retrieve the content of the field given by the input
                        'parameter generated by the EB server
                        If p_objValues.Item(l_strInput) Is Nothing Then
                            ' A missing input is stored as "" in the request, so later reads of
                            ' the key do not fail and the column gets an empty value.
                            p_objValues.Item(l_strInput) = ""
                        End If
                        l_strContent = p_objValues.Item(l_strInput).ToString
                        'If the type is date, we convert it to a good format for the database
                        If String.Compare(l_strType, "DATE") = 0 Then
                            ' The date is parsed in the thread locale's day/month order and
                            ' written month first, e.g. "03/04/..." in a French locale becomes
                            ' "04/03/...".
                            l_rDbDate = CStrToDate(l_strContent, GetThreadLocale(), "/"c)
                            l_strContent = l_rDbDate.ToString("MM/dd/yyyy")
                        End If
                    End If
                    ' DATE_TIME_CREAT and REC_DATE skip both the report echo and FormatValue, so
                    ' their content goes into VALUES as m_SetHiddenValue produced it.
                    If Not String.Compare(l_strTmp, "DATE_TIME_CREAT") = 0 AndAlso Not String.Compare(l_strTmp, "REC_DATE") = 0 Then
                        'Fill the output report string
                        If String.Compare(l_strSender, "1") = 0 Then
                            l_strXmlReturn.Append("<item i=""")
                            l_strXmlReturn.Append(l_strRecTbl)
                            l_strXmlReturn.Append("""><![CDATA[")
                            ' If the request has no item under the rpt key, ToString throws and
                            ' the whole insert is abandoned.
                            l_strXmlReturn.Append(p_objValues.Item(l_strRecTbl).ToString)
                            l_strXmlReturn.Append("]]></item>")
                        End If
                        'We modify the value of the content according
                        'to the type of the input
                        'For example: replacement of all ' by'' because
                        'of SQL insert
                        'Conversion of a date field into a string
                        'Conversion of Boolean field into a string
                        'Integer, money will stay unchanged... And will
                        'then be converted to the database field according
                        'to the ADO engine
                        FormatValue(l_strContent, l_strType)
                    End If

                    'Manage the end of the string
                    'The columns'ID
                    ' A comma goes before every column after the first one kept by the pk test.
                    If l_strTagContent.Length > 0 Then
                        ' Columns and values get commas in step, so their lists stay the same
                        ' length, e.g. "A,B" with "x,y".
                        l_strTagContent.Append(",")
                        l_strVal.Append(",")
                    End If
                    l_strTagContent.Append(l_strTmp)
                    'The value of the columns
                    l_strVal.Append(l_strContent)
                End If
                l_intIndex += 1
            Next
            l_oDoc = Nothing
            l_oSelectNodes = Nothing
            ' On initialise les objets ADO
            InitCommand(l_oCmd, True)
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi, "", "", -1)
            InitConnection(l_oCnx)
            l_oCmd.ActiveConnection = l_oCnx
            ' BeginTrans returns the nesting level. Before this point l_intTrans is 0, so
            ' FreeDbContext receives 0 for failures that happen before the transaction exists.
            l_intTrans = l_oCnx.BeginTrans
            'Manage the insertion of the line in ORDERPAYDATA table
            l_strSql.Append("INSERT INTO ORDERPAYDATA (")
            l_strSql.Append(l_strTagContent.ToString)
            l_strSql.Append(") VALUES (")
            l_strSql.Append(l_strVal.ToString)
            l_strSql.Append(")")
            l_oCmd.CommandText = l_strSql.ToString
            l_strSql.Remove(0, l_strSql.Length)
            l_oCmd.Execute()
            ' Get the last inserted ID from the table ORDERPAYDATA
            l_strSql.Append("select IDTRSVIR,DATE_TIME_CREAT from ORDERPAYDATA where RANDOM = ")
            ' The new row is found again by the RANDOM and DATE_TIME_CREAT values from
            ' m_SetHiddenValue, and only the first match is read. With no match, the Fields read
            ' on the empty recordset throws and goes to the catch.
            l_strSql.Append(l_strRandom)
            l_strSql.Append(" AND DATE_TIME_CREAT = ")
            l_strSql.Append(l_strDate.ToString)
            l_oCmd.CommandText = l_strSql.ToString
            l_oRs = l_oCmd.Execute
            l_lngIdVir = CType(l_oRs.Fields("IDTRSVIR").Value, Long)

            ' The creation date read back from the database is formatted for the report with its
            ' time, month first for US English and day first for other locales.
            If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                l_rDbDate = CType(l_oRs.Fields("DATE_TIME_CREAT").Value, Date)
                l_strDate = l_rDbDate.ToString("MM/dd/yyyy HH:mm:ss")

            Else
                l_rDbDate = CType(l_oRs.Fields("DATE_TIME_CREAT").Value, Date)
                l_strDate = l_rDbDate.ToString("dd/MM/yyyy HH:mm:ss")
            End If
            l_oRs.Close()
            l_oRs = Nothing
            l_strXmlReturn.Append("<item i=""IDTRS""><![CDATA[")
            l_strXmlReturn.Append(l_lngIdVir)
            l_strXmlReturn.Append("]]></item>")

            l_strXmlReturn.Append("<item i=""DATE_TIME_CREAT""><![CDATA[")
            l_strXmlReturn.Append(l_strDate)
            l_strXmlReturn.Append("]]></item>")
            ' Update de la table STATUS (STATUT = 1 == saisie réalisé)
            UpdateTableStatus(l_oCmd, l_lngIdVir.ToString, "1", User_Name, _
                                        FullUser_Name, p_objValues.Item("OBX_ACCOUNT").ToString, _
                                        p_objValues.Item("AMOUNT").ToString, p_objValues.Item("CURRENCY").ToString, _
                                        p_objValues.Item("OP_DATE").ToString, "", "ORDERPAYSTATUS", "")
            ' The status update above and the invoice rows below use the same command inside the
            ' open transaction. NBFACTURE must exist in the request or ToString throws. An empty
            ' value skips m_CreateFact, so any existing invoice rows are left as they are.
            If Not String.IsNullOrEmpty(p_objValues.Item("NBFACTURE").ToString) Then
                m_CreateFact(p_objValues, l_oCmd, l_lngIdVir)
            End If
            ' The commit covers the ORDERPAYDATA row, the status update and every invoice row
            ' together.
            l_oCnx.CommitTrans()
            l_oCmd = Nothing
            l_oCnx.Close()
            l_oCnx = Nothing
            l_strXmlReturn.Append("</rpt>")
            l_strReturn = l_strXmlReturn.ToString
        Catch e As Exception
            l_oDoc = Nothing
            l_oSelectNodes = Nothing
            ' l_intTrans tells FreeDbContext whether a transaction was begun, including when
            ' m_CreateFact fails after BeginTrans.
            FreeDbContext(l_oRs, l_oCmd, l_oCnx, l_intTrans)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16020]" + e.Message + "<!--" + e.StackTrace + "-->")
            Else
                RaiseComException("[16020]" + e.Message)
            End If
        End Try
        Return l_strReturn
    End Function

End Class
