Imports TRANSCODAGELIB
Imports System.Xml
Imports System.Globalization
Imports ADODB

Partial Public Class ImplIMP
    Inherits BASE
#Region "Vir Tmp"
    ''' <summary>
    ''' Get the value from XML and the list of the record to be modified
    ''' </summary>
    ''' <param name="p_strConfXmlPath">Xml path in the config file</param>
    ''' <param name="p_objXmlDoc">Xpath object to read the values in XML file</param>
    ''' <param name="p_strRandomed">Return a random number used to  get VT transaction</param>
    ''' <param name="p_strDateTime">Return the date-time value used to  get VT transaction </param>
    ''' <param name="p_strSQLInsertB">Return the column list of the </param>
    ''' <param name="p_strSQLInsertE">Return the values list</param>
    ''' <param name="p_oCmd">Command object</param>
    ''' <param name="p_strVirType">Type of payment</param>
    ''' <param name="p_strLevel">Level of importation</param>
    Private Sub m_GetValueFromXmlForVirTmp(ByVal p_strConfXmlPath As String _
        , ByRef p_objXmlDoc As XPath.XPathNavigator _
        , ByRef p_strRandomed As String _
        , ByRef p_strDateTime As String _
        , ByRef p_strSQLInsertB As Text.StringBuilder _
        , ByRef p_strSQLInsertE As Text.StringBuilder _
        , ByRef p_oCmd As ADODB.Command _
        , ByVal p_strVirType As String _
        , ByVal p_strLevel As String)

        ' Turns one section of the import configuration into a column list and a matching value
        ' list for an insert. Each "name" element under p_strConfXmlPath gives one column: its
        ' text is the column name, attribute p an XPath and type the value type. With v="1" the
        ' value is read from the payment document; otherwise m_SetHiddenValueVir supplies it. That
        ' call also receives the random and date-time strings that m_RecordFromObject later uses
        ' to find the inserted row.
        Dim l_objReader As XmlReader
        Dim l_objTmpXml As XPath.XPathNavigator = Nothing
        '-------------------
        'XML PATH
        '-------------------
        Dim l_strXmlPath As String
        Dim l_strColumn As String
        Dim l_strType As String = Nothing
        '----------
        Dim l_strValue As String = Nothing
        Try

            l_objReader = NavXmlImpConfigFile.SelectSingleNode(p_strConfXmlPath).ReadSubtree
            While l_objReader.Read()

                ' Only "name" elements produce output. ReadString consumes the element's text and
                ' moves the reader on.
                If String.Compare(l_objReader.Name, "name") = 0 Then
                    Dim l_strFixValue As String
                    l_strFixValue = l_objReader.GetAttribute("v", "")
                    l_strType = l_objReader.GetAttribute("type", "")
                    l_strXmlPath = l_objReader.GetAttribute("p", "")
                    l_strValue = ""
                    l_strColumn = l_objReader.ReadString()
                    'Search value
                    If String.Compare(l_strFixValue, "1") = 0 Then
                        ' A missing node leaves the value as "", and the column is still added.
                        l_objTmpXml = p_objXmlDoc.SelectSingleNode(l_strXmlPath)
                        If Not l_objTmpXml Is Nothing Then
                            l_strValue = l_objTmpXml.Value.Trim
                        End If
                        l_objTmpXml = Nothing
                    Else
                        m_SetHiddenValueVir(l_strValue _
                        , l_strXmlPath _
                        , p_strRandomed _
                        , p_strDateTime _
                        , p_strVirType _
                        , p_strLevel)
                    End If
                    ' m_CtrlI sees the value first, then FormatValue shapes it by type. The value
                    ' list takes the value exactly as FormatValue leaves it.
                    m_CtrlI(l_strXmlPath, l_strValue, p_oCmd, p_strVirType, p_strLevel)
                    '-Color transcoding is only realized on the after treatment of the Import (Line).
                    MyBase.FormatValue(l_strValue, l_strType)
                    ' Both builders get one entry per element in the same order, so column n
                    ' always pairs with value n. Callers append several sections into the same
                    ' builders; the leading comma is skipped only while a builder is empty.
                    If p_strSQLInsertB.Length = 0 Then
                        p_strSQLInsertB.Append(l_strColumn.ToString)
                    Else
                        p_strSQLInsertB.Append(",")
                        p_strSQLInsertB.Append(l_strColumn.ToString)
                    End If
                    If p_strSQLInsertE.Length = 0 Then
                        p_strSQLInsertE.Append(l_strValue.ToString)
                    Else
                        p_strSQLInsertE.Append(",")
                        p_strSQLInsertE.Append(l_strValue.ToString)
                    End If
                End If
            End While
            l_objReader = Nothing
            l_strColumn = Nothing
            l_strValue = Nothing
            l_strXmlPath = Nothing
            l_strType = Nothing

        Catch l_objException As Exception
            l_objReader = Nothing
            l_strColumn = Nothing
            l_strValue = Nothing
            l_strXmlPath = Nothing
            l_strType = Nothing
            l_objTmpXml = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[1003]" & l_objException.Message & "<!--" & l_objException.StackTrace & "-->")
            Else
                RaiseComException("[1003]" & l_objException.Message)
            End If
        End Try
    End Sub

#End Region
#Region "fact"
    ''' <summary>
    ''' Get the value from XML and the list of the record to be modified.
    ''' </summary>
    ''' <param name="p_strConfXmlPath">Xml path in the config file</param>
    ''' <param name="p_objXmlDoc">Xpath object to read the values in XML file</param>
    ''' <param name="p_strSQLInsertB">Return the column list</param>
    ''' <param name="p_strSQLInsertE">Return the values list</param>
    ''' <param name="p_oCmd">Command object</param>
    ''' <param name="p_strVirType">Type of payment</param>
    ''' <param name="p_i">Index of the detail of the payment</param>
    ''' <param name="p_lngIdTrsVir">Id of the payment</param>
    ''' <param name="p_strLevel">Level of importation</param>
    Private Sub m_GetValueFromXmlForFactTmp(ByVal p_strConfXmlPath As String _
        , ByRef p_objXmlDoc As XPath.XPathNavigator _
        , ByRef p_strSQLInsertB As Text.StringBuilder _
        , ByRef p_strSQLInsertE As Text.StringBuilder _
        , ByRef p_oCmd As ADODB.Command _
        , ByVal p_strVirType As String _
        , ByVal p_i As Integer _
        , ByVal p_lngIdTrsVir As Long _
        , ByVal p_strLevel As String)

        ' Follows the same pattern as m_GetValueFromXmlForVirTmp, for one invoice line. Config
        ' paths may hold "%i%", which is replaced by the line number p_i, so "[%i%]" in a path
        ' selects the second node when p_i is 2. Values not read from the file come from
        ' m_SetHiddenValueFact, which receives the id of the payment row already inserted.
        Dim l_objReader As XmlReader
        Dim l_objTmpXml As XPath.XPathNavigator = Nothing
        '-------------------
        'XML PATH
        '-------------------
        Dim l_strXmlPath As String
        Dim l_strColumn As String
        Dim l_strTranscoding As String = Nothing
        '----------
        Dim l_strValue As String = Nothing
        Dim l_strType As String = Nothing
        Try
            l_objReader = NavXmlImpConfigFile.SelectSingleNode(p_strConfXmlPath).ReadSubtree
            While l_objReader.Read()
                If String.Compare(l_objReader.Name, "name") = 0 Then
                    'TRANSCODING
                    l_strTranscoding = l_objReader.GetAttribute("t", "")
                    Dim l_strFixValue As String
                    l_strFixValue = l_objReader.GetAttribute("v", "")
                    l_strType = l_objReader.GetAttribute("type", "")
                    l_strXmlPath = l_objReader.GetAttribute("p", "")
                    l_strValue = ""
                    l_strXmlPath = l_strXmlPath.Replace("%i%", CStr(p_i))
                    l_strColumn = l_objReader.ReadString()
                    'Search value
                    If String.Compare(l_strFixValue, "1") = 0 Then
                        l_objTmpXml = p_objXmlDoc.SelectSingleNode(l_strXmlPath)
                        If Not l_objTmpXml Is Nothing Then
                            l_strValue = l_objTmpXml.Value.Trim
                            ' An empty invoice type becomes "10000". Paths containing
                            ' "invoice_typexml", including "invoice_typexml_payee", are left
                            ' alone.
                            If l_strXmlPath.Contains("invoice_type") AndAlso Not l_strXmlPath.Contains("invoice_typexml_payee") AndAlso Not l_strXmlPath.Contains("invoice_typexml") AndAlso String.IsNullOrEmpty(l_strValue) Then l_strValue = "10000"
                            ' The sign becomes a code: DEBIT gives "1", CREDIT gives "2", and
                            ' anything else, including empty, gives "10000". These mappings apply
                            ' only when the node exists; a missing node stays "".
                            If (l_strXmlPath.Contains("invoice_sign")) Then
                                If String.Compare(l_strValue, "DEBIT") = 0 Then
                                    l_strValue = "1"
                                ElseIf String.Compare(l_strValue, "CREDIT") = 0 Then
                                    l_strValue = "2"
                                Else
                                    l_strValue = "10000"
                                End If
                            End If
                        End If
                        l_objTmpXml = Nothing
                    Else
                        m_SetHiddenValueFact(l_strValue _
                        , l_strXmlPath _
                        , p_lngIdTrsVir)
                    End If
                    m_CtrlI(l_strXmlPath, l_strValue _
                    , p_oCmd, p_strVirType, p_strLevel)
                    'Transcoding is only realized on after treatment in Line after import
                    MyBase.FormatValue(l_strValue, l_strType)
                    ' Column and value lists grow in step, as in the payment section reader, so
                    ' the caller can put NUMLIGFACT in front of both.
                    If p_strSQLInsertB.Length = 0 Then
                        p_strSQLInsertB.Append(l_strColumn.ToString)
                    Else
                        p_strSQLInsertB.Append(",")
                        p_strSQLInsertB.Append(l_strColumn.ToString)
                    End If
                    If p_strSQLInsertE.Length = 0 Then
                        p_strSQLInsertE.Append(l_strValue.ToString)
                    Else
                        p_strSQLInsertE.Append(",")
                        p_strSQLInsertE.Append(l_strValue.ToString)
                    End If
                End If
            End While
            l_objReader = Nothing
            l_strColumn = Nothing
            l_strValue = Nothing
            l_strXmlPath = Nothing
            l_strType = Nothing
        Catch l_objException As Exception
            l_objTmpXml = Nothing
            l_objReader = Nothing
            l_strColumn = Nothing
            l_strValue = Nothing
            l_strXmlPath = Nothing
            l_strType = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[1009]" & l_objException.Message & "<!--" & l_objException.StackTrace & "-->")
            Else
                RaiseComException("[1009]" & l_objException.Message)
            End If
        End Try
    End Sub
#End Region


#Region "batch"
    ''' <summary>
    ''' Creation of a batch
    ''' </summary>
    Private Sub m_CreateBatchId(ByRef p_oCmd As ADODB.Command _
        , ByRef p_lngBatchId As Long _
        , ByVal p_strXmlFile As String _
        , ByVal p_strXmlAttrib As String _
        , ByVal p_strLevel As String _
        , ByVal p_strType As String)
        ' Creates the PAYBATCH row for an import, reads its generated IDBATCH back into
        ' p_lngBatchId and records status 0 for it in STATUS_PAYBATCH. p_strXmlAttrib is raw
        ' attribute text, from which origin_application, description and idfile are cut out by
        ' position.
        Dim l_datTmpDate As DateTime = New DateTime()
        Dim l_iIndexStart As Integer
        Dim l_iLenAppli As Integer
        Dim l_iIndexStart2 As Integer
        Dim l_iLenAppli2 As Integer
        '----Idfile
        Dim l_strIdFile As String = Nothing
        Dim l_iIndexStart4 As Integer
        Dim l_iLenAppli4 As Integer
        '------------------------------------
        Dim l_strRandom As String = Nothing
        Dim l_strDateTime As String

        Dim l_cImportationLevel As Char
        Dim l_cImportationType As Char

        Dim objRandom As Random = New Random()
        Dim l_rdsTmp As ADODB.Recordset = Nothing
        Try

            'set the level
            If String.Compare(p_strLevel, "TRN") = 0 Then
                ' TRN maps to "0" and RM to "1" in IMPLEVEL, while Type_Imp M and A map to "0" and
                ' "1" in IMPTYPE. Any other value is passed to RaiseComException.
                l_cImportationLevel = "0"c
            ElseIf (String.Compare(p_strLevel, "RM") = 0) Then
                l_cImportationLevel = "1"c
            Else
                RaiseComException("The importation level should be TRN or RM.")
            End If

            'set the type
            If String.Compare(Me.Type_Imp, "M") = 0 Then
                l_cImportationType = "0"c
            ElseIf (String.Compare(Me.Type_Imp, "A") = 0) Then
                l_cImportationType = "1"c
            Else
                RaiseComException("The importation type should be M or A.")
            End If

            l_datTmpDate = Date.Now

            ' The backslashes make t, s and the quotes literal. The result is an ODBC timestamp
            ' literal {ts 'yyyy-MM-dd HH:mm:ss'}, precise to the second, that goes straight into
            ' the SQL text.
            l_strDateTime = l_datTmpDate.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            ' The upper bound is this Random instance's hash code with the sign bit cleared, so
            ' the result is non-negative and below that bound (0 when the bound is 0). This number
            ' and the timestamp are the only key used to find the new row again.
            l_strRandom = objRandom.Next(objRandom.GetHashCode() And Integer.MaxValue).ToString


            ' The value is the text between the first quote after the attribute name and the next
            ' quote. For origin_application="APP", the start is just past the quote and the length
            ' is 3, giving "APP". If the name is absent, IndexOf returns -1 and the search throws,
            ' ending in the Catch.
            l_iIndexStart = p_strXmlAttrib.IndexOf("""", p_strXmlAttrib.IndexOf("origin_application")) + 1
            l_iLenAppli = p_strXmlAttrib.IndexOf("""", l_iIndexStart) - l_iIndexStart

            l_iIndexStart2 = p_strXmlAttrib.IndexOf("""", p_strXmlAttrib.IndexOf("description")) + 1
            l_iLenAppli2 = p_strXmlAttrib.IndexOf("""", l_iIndexStart2) - l_iIndexStart2

            ' With no idfile attribute (the word may still stand in another value), IDFILE stays null.
            If p_strXmlAttrib.IndexOf("idfile=""") >= 0 Then
                l_iIndexStart4 = p_strXmlAttrib.IndexOf("""", p_strXmlAttrib.IndexOf("idfile=""")) + 1
                l_iLenAppli4 = p_strXmlAttrib.IndexOf("""", l_iIndexStart4) - l_iIndexStart4
                l_strIdFile = p_strXmlAttrib.Substring(l_iIndexStart4, l_iLenAppli4)
            End If

            ' IDFILE is inserted unquoted, so only an all-digit value is kept: "123" stays, while
            ' "12a" or an empty value becomes the SQL keyword null.
            If String.IsNullOrEmpty(l_strIdFile) OrElse Not l_strIdFile.All(AddressOf Char.IsDigit) Then l_strIdFile = "null"

            ' REC_DATE uses the ODBC {fn now()} function, while DATE_TIME_CREAT gets the timestamp
            ' built above, which the next query matches exactly.
            p_oCmd.CommandText = "INSERT INTO PAYBATCH (FILENAME,APP_ORI,APP_DESC," _
                & "STATUS,RANDOM,REC_DATE,DATE_TIME_CREAT,VUNAME,IMPLEVEL,IMPSOURCE,IMPTYPE,IDFILE)" _
                & " VALUES ('" & p_strXmlFile.ToString.Replace("'", "''") _
                & "',N'" & p_strXmlAttrib.Substring(l_iIndexStart, l_iLenAppli).Replace("'", "''") _
                & "',N'" & p_strXmlAttrib.Substring(l_iIndexStart2, l_iLenAppli2).Replace("'", "''") _
                & "',0," & l_strRandom _
                & ",{fn now()}," & l_strDateTime.ToString _
                & ",'" & User_Name.Replace("'", "''") _
                & "'," & l_cImportationLevel & "," & l_cImportationType _
                & ",'" & p_strType.Replace("'", "''") & "'," & l_strIdFile & ")"

            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

            ' The row is found by the same random number and timestamp. The first row returned is
            ' used; if none is found, reading the field fails and control goes to the Catch.
            p_oCmd.CommandText() = "select IDBATCH from PAYBATCH" _
                & " where RANDOM = " & l_strRandom _
                & " AND DATE_TIME_CREAT = " & l_strDateTime.ToString

            l_rdsTmp = p_oCmd.Execute()

            p_lngBatchId = CType(l_rdsTmp.Fields("IDBATCH").Value, Long)


            l_rdsTmp.Close()
            l_rdsTmp = Nothing

            ' The status row reuses the batch's DATE_TIME_CREAT timestamp as its STATUS_DATE.
            p_oCmd.CommandText = "INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME)" _
                    & " values (" & p_lngBatchId.ToString & "," _
                    & "0," _
                    & l_strDateTime.ToString & ",'" _
                    & User_Name.Replace("'", "''") _
                    & "',N'" & FullUser_Name.Replace("'", "''") & "')"
            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
            objRandom = Nothing
            l_datTmpDate = Nothing
            l_strRandom = Nothing
            Exit Sub
        Catch l_objException As Exception
            ' Closes the read-back recordset if the failure happened while it was open.
            FreeDbContext(l_rdsTmp, Nothing, Nothing, 0)
            objRandom = Nothing
            l_datTmpDate = Nothing
            l_strRandom = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[1005]" & l_objException.Message & "<!--" & l_objException.StackTrace & "-->")
            Else
                RaiseComException("[1005]" & l_objException.Message)
            End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Source reference found in the XML file
    ''' </summary>
    ''' <param name="p_lngRemise">Return value of a REMISE if there is</param>
    Private Sub m_SetRemise(ByRef p_objXmlDoc As XPath.XPathNavigator, _
                                                            ByRef p_lngRemise As Long, _
                                                            ByRef p_oCmd As ADODB.Command, _
                                                            ByVal p_lngIdBatch As Long, _
                                                            ByVal p_strVirType As String)
        ' Finds or creates the REMISE row for the payment's remittance_reference and returns its
        ' id in p_lngRemise. An existing remise is reused only if VIR_TMP already links it to this
        ' entity and batch under the same label. Payments of one batch with the same reference
        ' therefore share a remise.
        Dim l_strSQL As Text.StringBuilder = New Text.StringBuilder("", 512)
        Dim l_strRefRemise As String
        Dim l_rdsTmp As ADODB.Recordset = Nothing
        Dim l_strDateTime As String
        Dim l_datTmpDate As DateTime = New DateTime()
        Dim l_strRandom As String
        Dim objRandom As Random = New Random()
        'Type of payment to determine the Datatype of the REMISE
        Dim l_shDataType As Short = 0
        ' A document without remittance_reference makes SelectSingleNode return Nothing; reading
        ' Value then throws and is reported as error 1014.
        Try
            'Get the remittance_reference from in the XML
            l_strRefRemise = p_objXmlDoc.SelectSingleNode("/payment_list/payment/general/remittance_reference").Value.ToString

            l_strSQL.Append("SELECT distinct(REMISE.IDREMISE) AS ID FROM REMISE,VIR_TMP WHERE " _
                & "VIR_TMP.IDREMISE = REMISE.IDREMISE AND REMISE.LIB_REMISE = N'")
            l_strSQL.Append(l_strRefRemise.Replace("'", "''"))
            l_strSQL.Append("' AND VIR_TMP.VPNAME = '")
            l_strSQL.Append(Entity_Name.Replace("'", "''"))
            l_strSQL.Append("' AND VIR_TMP.IDBATCH = ")
            l_strSQL.Append(p_lngIdBatch)
            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)

            l_rdsTmp = p_oCmd.Execute()

            'If the REMISE record is found, return the idremise
            If l_rdsTmp.EOF = False Then
                p_lngRemise = CType(l_rdsTmp.Fields("ID").Value, Long)
                l_rdsTmp.Close()
                l_rdsTmp = Nothing
            Else
                'If not found, create a new record REMISE and return the idremise.
                FreeDbContext(l_rdsTmp, Nothing, Nothing, 0)
                ' The new remise is found again the same way as a batch, by a timestamp precise to
                ' the second plus a random number.
                l_datTmpDate = Date.Now
                l_strDateTime = l_datTmpDate.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
                l_datTmpDate = Nothing
                l_strRandom = objRandom.Next(objRandom.GetHashCode() And Integer.MaxValue).ToString
                objRandom = Nothing
                l_strSQL.Append("INSERT INTO REMISE (REC_DATE,DATE_TIME_CREAT,RANDOM,VIR_TYPE,VPNAME,VUNAME,FULLVUNAME,LIB_REMISE,STATUS) VALUES ({fn now()},")
                l_strSQL.Append(l_strDateTime)
                l_strSQL.Append(",")
                l_strSQL.Append(l_strRandom)
                l_strSQL.Append(",")

                ' The payment type sets both VIR_TYPE and the AP data type checked at the end: vts
                ' 1, vdom 2, vint 3, vcom 4, chq 5, prelev 6.
                If String.Compare(p_strVirType, "vts") = 0 Then
                    l_shDataType = 1
                    l_strSQL.Append("1,'")
                ElseIf String.Compare(p_strVirType, "vdom") = 0 Then
                    l_strSQL.Append("2,'")
                    l_shDataType = 2
                ElseIf String.Compare(p_strVirType, "vint") = 0 Then
                    l_strSQL.Append("3,'")
                    l_shDataType = 3
                ElseIf String.Compare(p_strVirType, "vcom") = 0 Then
                    l_strSQL.Append("4,'")
                    l_shDataType = 4
                ElseIf String.Compare(p_strVirType, "chq") = 0 Then
                    l_strSQL.Append("5,'")
                    l_shDataType = 5
                ElseIf String.Compare(p_strVirType, "prelev") = 0 Then
                    l_strSQL.Append("6,'")
                    l_shDataType = 6
                End If

                l_strSQL.Append(Entity_Name.Replace("'", "''"))
                l_strSQL.Append("','")
                l_strSQL.Append(User_Name.Replace("'", "''"))
                l_strSQL.Append("',N'")
                l_strSQL.Append(FullUser_Name.Replace("'", "''"))
                l_strSQL.Append("',N'")
                l_strSQL.Append(l_strRefRemise.Replace("'", "''"))
                ' The remise is created with status 2, and the STATUS_REMISE row below records the
                ' same status.
                l_strSQL.Append("',2)")
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)

                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                l_strSQL.Append("SELECT IDREMISE FROM REMISE WHERE DATE_TIME_CREAT = ")
                l_strSQL.Append(l_strDateTime)
                l_strSQL.Append(" AND RANDOM = ")
                l_strSQL.Append(l_strRandom)
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                l_rdsTmp = p_oCmd.Execute()

                p_lngRemise = CType(l_rdsTmp.Fields("IDREMISE").Value, Long)
                l_rdsTmp.Close()
                l_rdsTmp = Nothing


                l_strSQL.Append(" INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES  (")
                l_strSQL.Append(p_lngRemise.ToString)
                l_strSQL.Append(",2,{fn now()},'")
                l_strSQL.Append(User_Name.Replace("'", "''"))
                l_strSQL.Append("',N'")
                l_strSQL.Append(FullUser_Name.Replace("'", "''"))
                l_strSQL.Append("')")
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                'Check if all the series have the datatype corresponding to the main payment and are AP active of the good entity
                l_strSQL.Append("SELECT count(*) AS CNT FROM AP WHERE ")
                ' This check runs only when a new remise is created, after its rows are inserted.
                ' At least one active level-1 AP of type 0 must exist for this entity and data
                ' type; otherwise ERROR1_RM_LEVEL is raised.
                l_strSQL.Append(" AP.APLEVEL = 1 And AP.STATUS = 1 And AP.APTYPE = 0")
                l_strSQL.Append(" AND AP.VPNAME = '")
                l_strSQL.Append(Entity_Name.Replace("'", "''"))
                l_strSQL.Append("' AND AP.DATATYPE = ")
                l_strSQL.Append(l_shDataType.ToString)

                p_oCmd.CommandText = l_strSQL.ToString
                l_rdsTmp = p_oCmd.Execute()
                Dim l_iCount As Integer = CInt(l_rdsTmp.Fields("CNT").Value)

                l_rdsTmp.Close()
                l_rdsTmp = Nothing
                If l_iCount <= 0 Then
                    RaiseComException(ERROR1_RM_LEVEL)
                End If
            End If

            l_strSQL = Nothing
            Exit Sub
        Catch l_objException As Exception
            l_strSQL = Nothing
            FreeDbContext(l_rdsTmp, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[1014]" & l_objException.Message & "<!--" & l_objException.StackTrace & "-->")
            Else
                RaiseComException("[1014]" & l_objException.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Compose the SQL (values) which is used to create a record in VIRTMP
    ''' </summary>
    Private Sub m_RecordFromObject(ByVal p_strVirType As String, _
                                    ByVal p_strLevel As String, _
                                    ByRef p_objXmlDoc As XPath.XPathNavigator, _
                                    ByVal p_lngIdBatch As Long, _
                                    ByRef p_oCmd As ADODB.Command)
        ' Stores one payment from the document in the temporary tables of batch p_lngIdBatch: the
        ' main row, the full XML, invoice lines, document URLs and the payee or payor. The order
        ' matters. At RM level the remise must exist before the main row refers to it, and the
        ' main row's id, read back after its insert, keys every later insert.
        Dim l_iCpt As Integer
        Dim l_lngIdTrsVir As Long, l_lngRemise As Long
        Dim l_strSqlInsertB As Text.StringBuilder = New Text.StringBuilder("", 4096)
        Dim l_strSqlInsertE As Text.StringBuilder = New Text.StringBuilder("", 4096)
        Dim l_strSql As Text.StringBuilder = New Text.StringBuilder("", 4096)
        Dim l_strTableName As String
        Dim l_strTableNameFact As String
        Dim l_strIdTrsName As String
        Dim l_strRandom As String = Nothing
        Dim l_strDateTime As String = Nothing

        Dim l_xmlNodeList As XPath.XPathNodeIterator = Nothing

        Dim l_objNav As XPath.XPathNavigator = Nothing

        Dim l_rdsTmp As Recordset = Nothing
        Try
            ' These are the default targets for transfers; type "op" switches to the order-pay
            ' tables and id column below.
            l_strTableName = "VIR_TMP"
            l_strTableNameFact = "FACT_VIRCOM_TMP"
            l_strIdTrsName = "IDTRSVIR"

            ' RM level outside "op" needs a remise, because only the transfer table takes
            ' IDREMISE.
            If String.Compare(p_strLevel, "RM") = 0 AndAlso _
            String.Compare(p_strVirType.ToString, "op") <> 0 Then
                'Create a Remise if necessary or use the existing remise
                m_SetRemise(p_objXmlDoc, l_lngRemise, p_oCmd, p_lngIdBatch, p_strVirType)
            End If
            If String.Compare(p_strVirType.ToString, "op") = 0 Then
                l_strTableName = "ORDERPAYDATA_TMP"
                l_strTableNameFact = "ORDERPAYFACT_TMP"
                l_strIdTrsName = "IDTRSOP"
            End If
            'Parse general node in the xml file
            m_GetValueFromXmlForVirTmp("//db/" & p_strVirType.ToString & "/general", p_objXmlDoc, l_strRandom, l_strDateTime, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, p_strLevel)

            'Parse parties node in the xml file
            m_GetValueFromXmlForVirTmp("//db/" & p_strVirType.ToString & "/parties", p_objXmlDoc, l_strRandom, l_strDateTime, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, p_strLevel)

            'Parse Transfer node in the xml file
            m_GetValueFromXmlForVirTmp("//db/" & p_strVirType.ToString & "/transfer", p_objXmlDoc, l_strRandom, l_strDateTime, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, p_strLevel)

            'Parse Payment_avice node in the xml file
            m_GetValueFromXmlForVirTmp("//db/" & p_strVirType.ToString & "/payment_advice", p_objXmlDoc, l_strRandom, l_strDateTime, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, p_strLevel)

            'Parse Instructions node in the xml file
            m_GetValueFromXmlForVirTmp("//db/" & p_strVirType.ToString & "/instructions", p_objXmlDoc, l_strRandom, l_strDateTime, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, p_strLevel)

            'Parse Declaration node in the xml file
            m_GetValueFromXmlForVirTmp("//db/" & p_strVirType.ToString & "/declaration", p_objXmlDoc, l_strRandom, l_strDateTime, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, p_strLevel)

            'Parse Financing node in the xml file
            m_GetValueFromXmlForVirTmp("//db/" & p_strVirType.ToString & "/financing", p_objXmlDoc, l_strRandom, l_strDateTime, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, p_strLevel)

            'Parse Unpaid node in the xml file
            m_GetValueFromXmlForVirTmp("//db/" & p_strVirType.ToString & "/unpaid", p_objXmlDoc, l_strRandom, l_strDateTime, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, p_strLevel)

            ' The eight sections above, parsed from general to unpaid into the same two builders,
            ' form one column list and one matching value list. IDBATCH, and IDREMISE at RM level
            ' outside "op", are placed in front of both lists in the same order.
            l_strSql.Append("INSERT INTO ")
            l_strSql.Append(l_strTableName)
            l_strSql.Append(" (IDBATCH,")
            If String.Compare(p_strLevel, "RM") = 0 AndAlso _
            String.Compare(p_strVirType.ToString, "op") <> 0 Then 'IDREMISE is not exist in orderpaydata_tmp
                l_strSql.Append("IDREMISE,")
            End If
            l_strSql.Append(l_strSqlInsertB.ToString)
            l_strSql.Append(") VALUES (")
            l_strSql.Append(p_lngIdBatch.ToString)
            l_strSql.Append(",")

            If String.Compare(p_strLevel, "RM") = 0 AndAlso _
            String.Compare(p_strVirType.ToString, "op") <> 0 Then
                l_strSql.Append(l_lngRemise.ToString)
                l_strSql.Append(",")
            End If
            l_strSql.Append(l_strSqlInsertE.ToString)
            l_strSql.Append(")")
            p_oCmd.CommandText = l_strSql.ToString
            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)


            'Check the Insert
            l_strSql.Remove(0, l_strSql.Length)
            ' The new row is found by batch id plus the RANDOM and DATE_TIME_CREAT values set
            ' while parsing the sections. The column read is IDTRSVIR for every type, including
            ' "op".
            l_strSql.Append("select IDTRSVIR from ")
            l_strSql.Append(l_strTableName)
            l_strSql.Append(" where RANDOM = ")
            l_strSql.Append(l_strRandom)
            l_strSql.Append(" AND IDBATCH = ")
            l_strSql.Append(p_lngIdBatch.ToString)
            l_strSql.Append(" AND DATE_TIME_CREAT = ")
            l_strSql.Append(l_strDateTime.ToString)
            p_oCmd.CommandText = l_strSql.ToString
            l_rdsTmp = p_oCmd.Execute()
            ' The id is read without an EOF check, so if no row is found this read fails and
            ' control goes to the Catch.
            l_lngIdTrsVir = CType(l_rdsTmp.Fields("IDTRSVIR").Value, Long)

            l_strSql.Remove(0, l_strSql.Length)

            l_rdsTmp.Close()
            l_rdsTmp = Nothing


            ' The XML is passed through the "?" placeholder as an adLongVarChar parameter of
            ' maximum size, holding the inner XML of payment_list, instead of being written into
            ' the SQL text.
            l_strSql.Append("INSERT INTO PAYIMPXML (")
            l_strSql.Append(l_strIdTrsName)
            l_strSql.Append(",XML) VALUES (")
            l_strSql.Append(l_lngIdTrsVir.ToString)
            l_strSql.Append(",?)")
            p_oCmd.CommandText = l_strSql.ToString
            p_oCmd.Parameters.Append(p_oCmd.CreateParameter("XML", DataTypeEnum.adLongVarChar, ParameterDirectionEnum.adParamInput, Integer.MaxValue, p_objXmlDoc.SelectSingleNode("//payment_list").InnerXml))
            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
            l_strSql.Remove(0, l_strSql.Length)

            ' The parameter stays in the Parameters collection of the shared command until it is
            ' deleted, and every later statement here has no placeholder.
            p_oCmd.Parameters.Delete("XML")


            ' Invoice lines are stored only when invoices_nb exists and is not blank. Each
            ' invoice_detail node gives one row, numbered from 1 in NUMLIGFACT, and that number
            ' also fills "%i%" in the config paths.
            l_objNav = p_objXmlDoc.SelectSingleNode("//payment_list/payment/transfer/invoices_nb")
            If Not l_objNav Is Nothing Then
                If Not String.IsNullOrEmpty(l_objNav.Value.Trim) Then ' If the invoices_nb field is filled, the insert of the invoice is mandatory
                    l_xmlNodeList = p_objXmlDoc.Select("//payment_list/payment/invoices/invoice_detail")
                    If Not l_xmlNodeList Is Nothing Then
                        For l_iCpt = 1 To l_xmlNodeList.Count Step 1
                            ' The builders are emptied for each line because the section reader
                            ' appends to whatever they already hold.
                            l_strSqlInsertB.Remove(0, l_strSqlInsertB.Length)
                            l_strSqlInsertE.Remove(0, l_strSqlInsertE.Length)

                            ' -- Value Sql for FACT_VIRCOM_TMP
                            m_GetValueFromXmlForFactTmp("//db/" & p_strVirType.ToString & "/invoices/invoice_detail", p_objXmlDoc, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, l_iCpt, l_lngIdTrsVir, p_strLevel)

                            l_strSql.Append("INSERT INTO ")
                            l_strSql.Append(l_strTableNameFact)
                            l_strSql.Append(" (NUMLIGFACT,")
                            l_strSql.Append(l_strSqlInsertB.ToString)
                            l_strSql.Append(") VALUES (")
                            l_strSql.Append(l_iCpt.ToString)
                            l_strSql.Append(",")
                            l_strSql.Append(l_strSqlInsertE.ToString)
                            l_strSql.Append(")")
                            p_oCmd.CommandText = l_strSql.ToString
                            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                            l_strSql.Remove(0, l_strSql.Length)
                        Next
                        l_xmlNodeList = Nothing
                    End If
                End If
                l_objNav = Nothing
            End If

            ' -- Value Sql for URLVIR_TMP documents
            If String.Compare(p_strVirType.ToString, "op") <> 0 AndAlso _
            String.Compare(p_strVirType.ToString, "prelev") <> 0 Then

                ' Document URLs are stored for every type except "op" and "prelev". Each url node
                ' gives one URLVIR_TMP row with the transfer id and the entity, and its position
                ' l_iCpt is passed to the reader.
                l_xmlNodeList = p_objXmlDoc.Select("//payment_list/payment/document/url")
                If Not l_xmlNodeList Is Nothing Then
                    For l_iCpt = 1 To l_xmlNodeList.Count Step 1
                        l_strSqlInsertB.Remove(0, l_strSqlInsertB.Length)
                        l_strSqlInsertE.Remove(0, l_strSqlInsertE.Length)

                        m_GetValueFromXmlForUrlvirTmp("//db/" & p_strVirType.ToString & "/document", p_objXmlDoc, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, l_iCpt)

                        l_strSql.Append("INSERT INTO URLVIR_TMP (IDTRSVIR,VPNAME,")
                        l_strSql.Append(l_strSqlInsertB.ToString)
                        l_strSql.Append(") VALUES (")
                        l_strSql.Append(l_lngIdTrsVir.ToString)
                        l_strSql.Append(",'")
                        l_strSql.Append(Entity_Name.Replace("'", "''"))
                        l_strSql.Append("',")
                        l_strSql.Append(l_strSqlInsertE.ToString)
                        l_strSql.Append(")")
                        p_oCmd.CommandText = l_strSql.ToString
                        p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                        l_strSql.Remove(0, l_strSql.Length)
                    Next
                    l_xmlNodeList = Nothing
                End If
            End If

            ' No payee or payor row is stored for "vts". "prelev" stores its payor section and
            ' every other type its payee section, both in BENEF_TMP.
            If String.Compare(p_strVirType.ToString, "vts") <> 0 Then
                If String.Compare(p_strVirType.ToString, "prelev") = 0 Then

                    l_strSqlInsertB.Remove(0, l_strSqlInsertB.Length)
                    l_strSqlInsertE.Remove(0, l_strSqlInsertE.Length)

                    m_GetValueFromXmlForBenefTmp("//db/" & p_strVirType.ToString & "/payor", p_objXmlDoc, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, p_strLevel)

                    ' For "prelev" the key column is always IDTRSVIR. The payee insert below uses
                    ' the type's own id column, which is IDTRSOP for "op".
                    l_strSql.Append("INSERT INTO BENEF_TMP (IDTRSVIR,")
                    l_strSql.Append(l_strSqlInsertB.ToString)
                    l_strSql.Append(") VALUES (")
                    l_strSql.Append(l_lngIdTrsVir.ToString)
                    l_strSql.Append(",")
                    l_strSql.Append(l_strSqlInsertE.ToString)
                    l_strSql.Append(")")
                    p_oCmd.CommandText = l_strSql.ToString
                    p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                    l_strSql.Remove(0, l_strSql.Length)
                Else
                    l_strSqlInsertB.Remove(0, l_strSqlInsertB.Length)
                    l_strSqlInsertE.Remove(0, l_strSqlInsertE.Length)

                    m_GetValueFromXmlForBenefTmp("//db/" & p_strVirType.ToString & "/payee", p_objXmlDoc, l_strSqlInsertB, l_strSqlInsertE, p_oCmd, p_strVirType, p_strLevel)

                    l_strSql.Append("INSERT INTO BENEF_TMP (")
                    l_strSql.Append(l_strIdTrsName)
                    l_strSql.Append(",")
                    l_strSql.Append(l_strSqlInsertB.ToString)
                    l_strSql.Append(") VALUES (")
                    l_strSql.Append(l_lngIdTrsVir.ToString)
                    l_strSql.Append(",")
                    l_strSql.Append(l_strSqlInsertE.ToString)
                    l_strSql.Append(")")
                    p_oCmd.CommandText = l_strSql.ToString
                    p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                    l_strSql.Remove(0, l_strSql.Length)
                End If
            End If

            'Dispose the objects use to compose the SQL
            l_strSqlInsertB = Nothing
            l_strSqlInsertE = Nothing
            l_strRandom = Nothing
            l_strSql = Nothing

        Catch l_objException As Exception
            ' Closes the id read-back recordset if the failure happened while it was open.
            FreeDbContext(l_rdsTmp, Nothing, Nothing, 0)
            l_strSqlInsertB = Nothing
            l_strSqlInsertE = Nothing
            l_xmlNodeList = Nothing
            l_objNav = Nothing
            ' The first error while WriteStackTrace is False also carries the stack trace and the
            ' SQL text last set on the command.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[1004] " & l_objException.Message & "<!--" & l_objException.StackTrace & "-->" & p_oCmd.CommandText)
            Else
                RaiseComException("[1004] " & l_objException.Message)
            End If
        End Try
    End Sub
End Class
