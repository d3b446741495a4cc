Imports System.Diagnostics
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text
Imports System.Globalization
Imports ADODB
Imports System.Math

Imports Sage.Eb.COMMONPAY
Imports Sage.Eb.Sync.Data
Imports System.Reflection
Imports TranscodageLib


Partial Public Class ImplIMP
    Inherits BASE



#Region "Control Transfer"
    ''' <summary>
    ''' Maps cheque-import fields to stored codes according to which fragment the XML path contains,
    ''' and the first matching fragment wins. The Boolean result is True only when the type is
    ''' something other than "CH". Because p_strValue is ByRef, the caller sees the converted code.
    ''' A Nothing value reaches .ToString in the Select branches, and the resulting exception is
    ''' re-raised with code [1013].
    ''' </summary>
    Private Function m_CtrlI_chq(ByVal p_strXmlPath As String, _
                                 ByRef p_strValue As String, _
                                 ByRef p_oCmd As ADODB.Command, _
                                 ByVal p_strLevel As String) As Boolean

        Try
            If p_strXmlPath.Contains("general/type") Then
                ' String.Compare is case-sensitive here, so "ch" counts as a different type: the
                ' value becomes "0" and the function returns True. Only the exact text "CH"
                ' becomes the cheque type code "5" and returns False.
                If String.Compare(p_strValue, "CH") <> 0 Then
                    p_strValue = "0"
                    Return True
                Else
                    p_strValue = "5"
                    Return False
                End If
            ElseIf p_strXmlPath.Contains("general/transaction_category") Then
                ' Category series 5 matches the cheque type code set above. When m_TestCatSerie
                ' rejects the category, the error raised depends on the level: exactly "RM" gives
                ' ERROR2_RM_LEVEL, and any other level gives ERROR1_TRM_LEVEL.
                If m_TestCatSerie(5, p_strLevel, p_oCmd, p_strValue) = False Then
                    If String.Compare(p_strLevel, "RM") = 0 Then
                        RaiseComException(ERROR2_RM_LEVEL)
                    Else
                        RaiseComException(ERROR1_TRM_LEVEL)
                    End If
                End If
                Return False
            ElseIf p_strXmlPath.Contains("transfer/finality") Then
                ' ToUpper makes the match case-insensitive, so "salary" and "Salary" both become
                ' "1". An empty value stays empty, and any unknown word becomes "10000".
                Select Case p_strValue.ToString.ToUpper
                    Case "STANDARD"
                        p_strValue = "0"
                    Case "SALARY"
                        p_strValue = "1"
                    Case "SUPPLIER"
                        p_strValue = "2"
                    Case "PENSION"
                        p_strValue = "3"
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select
                Return False
            ElseIf p_strXmlPath.Contains("transfer/fees_imputation") Then
                ' PAYOR becomes "1", PAYEE becomes "2", an empty value is kept and anything else
                ' becomes "10000". SHARED is not listed here, so for a cheque it also becomes
                ' "10000". This branch has no Return, so control reaches End Function and the
                ' function yields False, the Boolean default.
                Select Case p_strValue.ToString.ToUpper
                    Case "PAYOR"
                        p_strValue = "1"
                    Case "PAYEE"
                        p_strValue = "2"
                    Case "" 'Default value
                    Case Else
                        p_strValue = "10000"
                End Select
            ElseIf p_strXmlPath.Contains("transfer/invoices_nb") Then 'If the invoices number is empty, we save in the database the default value
                ' A missing or empty invoice count is stored as "0". A non-empty value is left as
                ' given, with no check that it is numeric.
                If String.IsNullOrEmpty(p_strValue) Then p_strValue = "0"
                Return False
            Else
                Return False
            End If

        Catch ex As Exception
            ' The first exception handled while WriteStackTrace is False carries its stack trace
            ' inside an XML comment marker. The flag is set first, so later failures report only
            ' the [1013] code and the message.
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[1013]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1013]" & ex.Message)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Direct-debit counterpart of m_CtrlI_chq. Type "PR" becomes code "6", the category check uses
    ''' series 6, fee imputation also accepts SHARED, and finality has its own longer table. The
    ''' finality and mandate branches have no Return and end with the default False, so True again
    ''' comes only from an unexpected type.
    ''' </summary>
    Private Function m_CtrlI_prelev(ByVal p_strXmlPath As String, _
                                    ByRef p_strValue As String, _
                                    ByRef p_oCmd As ADODB.Command, _
                                    ByVal p_strLevel As String) As Boolean

        Try
            If p_strXmlPath.Contains("general/type") Then
                If String.Compare(p_strValue, "PR") <> 0 Then
                    p_strValue = "0"
                    Return True
                Else
                    p_strValue = "6"
                    Return False
                End If
            ElseIf p_strXmlPath.Contains("general/transaction_category") Then
                ' Category series 6 pairs with the direct-debit type code "6". Failure handling by
                ' level is the same as for cheques.
                If m_TestCatSerie(6, p_strLevel, p_oCmd, p_strValue) = False Then
                    If String.Compare(p_strLevel, "RM") = 0 Then
                        RaiseComException(ERROR2_RM_LEVEL)
                    Else
                        RaiseComException(ERROR1_TRM_LEVEL)
                    End If
                End If
                Return False
            ElseIf p_strXmlPath.Contains("transfer/fees_imputation") Then
                ' Unlike the cheque mapping, SHARED is accepted here and becomes "3".
                Select Case p_strValue.ToString.ToUpper
                    Case "PAYOR"
                        p_strValue = "1"
                    Case "PAYEE"
                        p_strValue = "2"
                    Case "SHARED"
                        p_strValue = "3"
                    Case "" 'Default value
                    Case Else
                        p_strValue = "10000"
                End Select
                Return False
            ElseIf p_strXmlPath.Contains("transfer/finality") Then
                ' The comparison is on the upper-cased text, so labels must match exactly apart
                ' from case, spaces and slashes included. "Gas/Electricity" gives "11", while "gas
                ' electricity" falls through to "10000". Codes run from 1 to 33 with no zero, and
                ' an empty value stays empty.
                Select Case p_strValue.ToString.ToUpper
                    Case "STANDARD"
                        p_strValue = "1"
                    Case "BLUE NUMBER"
                        p_strValue = "2"
                    Case "COLLECTION"
                        p_strValue = "3"
                    Case "DATA COMMUNICATION SERVICE"
                        p_strValue = "4"
                    Case "DIGITAL NETWORK"
                        p_strValue = "5"
                    Case "DIVERSE SERVICES"
                        p_strValue = "6"
                    Case "EARTHSTATESERVICE"
                        p_strValue = "7"
                    Case "ELECTRICITY"
                        p_strValue = "8"
                    Case "FIRST CUSTOMER CLIP"
                        p_strValue = "9"
                    Case "GAS"
                        p_strValue = "10"
                    Case "GAS/ELECTRICITY"
                        p_strValue = "11"
                    Case "GREEN NUMBER"
                        p_strValue = "12"
                    Case "GREEN NUMBER IN"
                        p_strValue = "13"
                    Case "HOUSE LEASE"
                        p_strValue = "14"
                    Case "INSURANCE"
                        p_strValue = "15"
                    Case "LET SYSTEM"
                        p_strValue = "16"
                    Case "MOBILE LET SYSTEM"
                        p_strValue = "17"
                    Case "MOBILE PHONE"
                        p_strValue = "18"
                    Case "PHONE"
                        p_strValue = "19"
                    Case "QUOTA"
                        p_strValue = "20"
                    Case "SANEAMENTO"
                        p_strValue = "21"
                    Case "SUPPLIER"
                        p_strValue = "22"
                    Case "TELEBIP"
                        p_strValue = "23"
                    Case "TELECOMMUNICATION AND POST"
                        p_strValue = "24"
                    Case "TELEVISION"
                        p_strValue = "25"
                    Case "TELEX"
                        p_strValue = "26"
                    Case "TRANSFERT"
                        p_strValue = "27"
                    Case "VAT COLLECTION"
                        p_strValue = "28"
                    Case "VIDEOTEX"
                        p_strValue = "29"
                    Case "WATER"
                        p_strValue = "30"
                    Case "WATER/ELECTRICITY"
                        p_strValue = "31"
                    Case "WATER/SANEAMENTO"
                        p_strValue = "32"
                    Case "RENT"
                        p_strValue = "33"
                    Case "" 'Default value
                    Case Else
                        p_strValue = "10000"
                End Select

            ElseIf p_strXmlPath.Contains("transfer/mandate") Then
                ' Trim keeps whitespace-only references from being looked up, and such references
                ' are left unchanged. A non-blank reference is replaced by what m_GetMandateId
                ' returns for the untrimmed text.
                If Not String.IsNullOrEmpty(p_strValue.Trim) Then
                    'get the mandate id instead of the mandate reference
                    p_strValue = m_GetMandateId(p_oCmd, p_strValue)
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            ' [1016] marks failures in this method. As in m_CtrlI_chq, only the first reported
            ' failure carries the stack trace.
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[1016]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1016]" & ex.Message)
            End If
        End Try

    End Function

#End Region

#Region "Get corresponding values for BENEF record (hidden from XML)"
    ''' <summary>
    ''' Supplies values for payee and payor fields that the import XML does not carry, matched by
    ''' path fragment. A path that matches no branch leaves p_strValue as it was.
    ''' </summary>
    Private Sub m_SetHiddenValueBenef(ByRef p_strValue As String, _
                                      ByVal p_strXmlPath As String)
        Try
            ' validtiers and status_action are forced to "0", and source is forced to "1", for
            ' both payee and payor.
            If p_strXmlPath.Contains("payee/validtiers") Or p_strXmlPath.Contains("payor/validtiers") Then
                p_strValue = "0"
            ElseIf p_strXmlPath.Contains("payee/status_vuname") Then 'vuname
                ' An empty or Nothing user name yields "", so the value is never Nothing after
                ' this branch. String.Copy returns a separate string instance with the same text.
                If Not String.IsNullOrEmpty(User_Name) Then
                    p_strValue = String.Copy(User_Name)
                Else
                    p_strValue = ""
                End If
            ElseIf p_strXmlPath.Contains("payee/status_fullvuname") Or p_strXmlPath.Contains("payor/status_fullvuname") Then
                ' Both the full name and vpname take Entity_Name, not a user field, with the same
                ' empty-to-"" rule.
                If Not String.IsNullOrEmpty(Entity_Name) Then
                    p_strValue = String.Copy(Entity_Name)
                Else
                    p_strValue = ""
                End If
            ElseIf p_strXmlPath.Contains("payee/status_action") Or p_strXmlPath.Contains("payor/status_action") Then
                p_strValue = "0"
            ElseIf p_strXmlPath.Contains("payee/source") Or p_strXmlPath.Contains("payor/source") Then
                p_strValue = "1"
            ElseIf p_strXmlPath.Contains("payee/vpname") Or p_strXmlPath.Contains("payor/vpname") Then
                If Not String.IsNullOrEmpty(Entity_Name) Then
                    p_strValue = String.Copy(Entity_Name)
                Else
                    p_strValue = ""
                End If
            End If

        Catch ex As Exception
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[1010]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1010]" & ex.Message)
            End If
        End Try
    End Sub
#End Region

#Region "Get corresponding values for FACT record (hidden from XML)"
    ''' <summary>
    ''' Fills invoice fields that are absent from the XML, matched by fragments of the element name
    ''' rather than by a full path.
    ''' </summary>
    Private Sub m_SetHiddenValueFact(ByRef p_strValue As String, _
                                     ByVal p_strElmnt As String, _
                                     ByVal p_lngIdTrsVir As Long)
        Try
            ' The invoice row is tied to its transfer through the id passed in, written as decimal
            ' text: 42 becomes "42".
            If p_strElmnt.Contains("invoice_idtrsvir") Then
                p_strValue = CStr(p_lngIdTrsVir)
            ElseIf p_strElmnt.Contains("invoice_vuname") Then
                If Not String.IsNullOrEmpty(User_Name) Then
                    p_strValue = String.Copy(User_Name)
                Else
                    p_strValue = ""
                End If
            ElseIf p_strElmnt.Contains("invoice_vpname") Then
                If Not String.IsNullOrEmpty(Entity_Name) Then
                    p_strValue = String.Copy(Entity_Name)
                Else
                    p_strValue = ""
                End If
            ElseIf p_strElmnt.Contains("invoice_type") Then
                ' Invoice type and sign are fixed values, "380" and "1", whatever the incoming
                ' value.
                p_strValue = "380"
            ElseIf p_strElmnt.Contains("invoice_sign") Then
                p_strValue = "1"
            End If

        Catch ex As Exception
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[1008]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1008]" & ex.Message)
            End If
        End Try
    End Sub
#End Region

#Region "Get corresponding values for TRS_VIR record (hidden from XML)"
    ''' <summary>
    ''' Supplies TRS_VIR fields missing from the XML. Branch order matters because matching uses
    ''' Contains. "general/status_date" and "general/status_vuname" both contain "general/status",
    ''' so their branches must stay above the generic status branch, or they would receive a status
    ''' code instead.
    ''' </summary>
    Private Sub m_SetHiddenValueVir(ByRef p_strValue As String, _
                                    ByVal p_strXmlPath As String, _
                                    ByRef p_strRandomed As String, _
                                    ByRef p_strDateTime As String, _
                                    ByVal p_strVirType As String, _
                                    ByVal p_strLevel As String)
        Try
            If p_strXmlPath.Contains("general/source") Then
                p_strValue = "1"
            ElseIf p_strXmlPath.Contains("general/reparti") Then
                p_strValue = "0"
            ElseIf p_strXmlPath.Contains("general/status_date") Then
                ' "{fn now()}" is the ODBC scalar-function escape, so the timestamp is evaluated
                ' by the database rather than taken from this process.
                p_strValue = "{fn now()}"
            ElseIf p_strXmlPath.Contains("general/status_vuname") Then
                If Not String.IsNullOrEmpty(User_Name) Then
                    p_strValue = String.Copy(User_Name)
                Else
                    p_strValue = ""
                End If
            ElseIf p_strXmlPath.Contains("general/date_time_creat") Then
                ' m_objDateTime advances by one second on each call, so successive records get
                ' distinct creation stamps. A stored 10:15:30 yields 10:15:31 on the first call
                ' and 10:15:32 on the next, because the new time is kept in the field for the
                ' following call.
                m_objDateTime = m_objDateTime.AddSeconds(1)
                ' The backslashes make "ts" literal, producing an ODBC timestamp escape of the
                ' form {ts '... 10:15:31'}. InvariantInfo keeps the separators fixed whatever the
                ' thread culture. The text is also handed back through p_strDateTime.
                p_strDateTime = (m_objDateTime).ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
                p_strValue = String.Copy(p_strDateTime)
            ElseIf p_strXmlPath.Contains("general/random") Then
                Dim objRandom As New Random
                ' Masking with Integer.MaxValue clears the sign bit, so the bound passed to Next
                ' is never negative. The result runs from 0 up to one less than that bound, and is
                ' 0 when the bound is 0. The text is returned in both p_strValue and
                ' p_strRandomed.
                p_strRandomed = objRandom.Next(objRandom.GetHashCode And Integer.MaxValue).ToString
                p_strValue = String.Copy(p_strRandomed)
                objRandom = Nothing
            ElseIf p_strXmlPath.Contains("general/rec_date") Then
                p_strValue = "{fn now()}"
            ElseIf p_strXmlPath.Contains("general/vpname") Then
                If Not String.IsNullOrEmpty(Entity_Name) Then
                    p_strValue = String.Copy(Entity_Name)
                Else
                    p_strValue = ""
                End If
            ElseIf p_strXmlPath.Contains("general/vuname") Then
                If Not String.IsNullOrEmpty(User_Name) Then
                    p_strValue = String.Copy(User_Name)
                Else
                    p_strValue = ""
                End If
            ElseIf p_strXmlPath.Contains("general/fullvuname") Then
                If Not String.IsNullOrEmpty(FullUser_Name) Then
                    p_strValue = String.Copy(FullUser_Name)
                Else
                    p_strValue = ""
                End If
            ElseIf p_strXmlPath.Contains("general/status") Then
                ' The status is "6" for the level exactly "RM" and "1" for every other level,
                ' compared case-sensitively.
                If String.Compare(p_strLevel, "RM") = 0 Then
                    p_strValue = "6"
                Else
                    p_strValue = "1"
                End If
            ElseIf p_strXmlPath.Contains("transfer/vir_mode") Then
                ' vts, vdom, vint and chq all receive "2". Any other type, prelev and vcom
                ' included, gets an empty string.
                If String.Compare(p_strVirType, "vts") = 0 Then
                    p_strValue = "2"
                ElseIf String.Compare(p_strVirType, "vdom") = 0 _
                   Or String.Compare(p_strVirType, "vint") = 0 _
                   Or String.Compare(p_strVirType, "chq") = 0 Then
                    p_strValue = "2"
                Else
                    p_strValue = ""
                End If
            ElseIf p_strXmlPath.Contains("transfer/acc_frais") Then
                ' acc_frais is always set to "0", whatever the input.
                p_strValue = "0"
            End If

        Catch ex As Exception
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[1001]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1001]" & ex.Message)
            End If
        End Try
    End Sub
#End Region

#Region "Determine corresponding values in XML file and corresponding database field for URL_VIR_TMP pointer"
    ''' <summary>
    ''' Builds the column list (p_strSQLInsertB) and the value list (p_strSQLInsertE) of an insert
    ''' for file references, one config "name" entry at a time. Both builders are appended to and
    ''' never cleared, and a comma is added only when a builder already holds text. The caller
    ''' supplies the builders, and they stay aligned entry by entry.
    ''' </summary>
    Private Sub m_GetValueFromXmlForUrlvirTmp(ByVal p_strConfXmlPath As String, _
                                              ByRef p_objXmlDoc As XPathNavigator, _
                                              ByRef p_strSQLInsertB As StringBuilder, _
                                              ByRef p_strSQLInsertE As StringBuilder, _
                                              ByRef p_oCmd As Command, _
                                              ByVal p_i As Integer)
        Dim objXmlReaderConf As Xml.XmlReader
        Dim objXmlNode As XPathNavigator = Nothing

        Dim lngIndex As Integer
        Dim strXmlNodeElmnt As String
        Dim strXmlValue As String = Nothing
        Dim strBaseElmntPath As String = Nothing

        Try
            ' A config path that selects nothing makes SelectSingleNode return Nothing, and the
            ' resulting exception is reported as [1060]. ReadSubtree limits reading to that node
            ' and its descendants.
            objXmlReaderConf = NavXmlImpConfigFile.SelectSingleNode(p_strConfXmlPath).ReadSubtree

            ' Each "name" element describes one field: attribute v set to "1" means the value is
            ' read from the import XML, p holds the XPath, and the element text is the column part
            ' of the insert.
            While objXmlReaderConf.Read
                If String.Compare(objXmlReaderConf.Name, "name") = 0 Then
                    Dim strXmlExist As String = objXmlReaderConf.GetAttribute("v", "")
                    Dim strTypeConvert As String = objXmlReaderConf.GetAttribute("type", "")
                    strBaseElmntPath = objXmlReaderConf.GetAttribute("p", "")
                    ' The value is reset for each entry, so a missing node or a v other than "1"
                    ' never carries over a previous entry's value.
                    strXmlValue = ""
                    ' "%i%" in the XPath is replaced by p_i, so one config entry serves every
                    ' repeated item. With p_i = 3, ".../file[%i%]" becomes ".../file[3]".
                    strBaseElmntPath = strBaseElmntPath.Replace("%i%", CStr(p_i))
                    ' ReadString consumes the element text and moves the reader past the element,
                    ' so the attributes must be read before this call.
                    strXmlNodeElmnt = objXmlReaderConf.ReadString

                    ' Entries whose v is not "1" keep the empty value and add nothing. There is no
                    ' hidden-value fallback here, unlike the BENEF method.
                    If String.Compare(strXmlExist, "1") = 0 Then
                        objXmlNode = p_objXmlDoc.SelectSingleNode(strBaseElmntPath)
                        If objXmlNode IsNot Nothing Then
                            strXmlValue = objXmlNode.Value.Trim
                        End If
                        objXmlNode = Nothing
                    End If

                    If Not String.IsNullOrEmpty(strXmlValue) Then
                        lngIndex = strXmlValue.LastIndexOf("/"c)
                        ' The split uses the last forward slash, or the last backslash when no
                        ' forward slash sits past position 0. "C:\docs\a.pdf" has no '/' and its
                        ' last '\' is at index 7, which gives "'C:\docs','a.pdf'".
                        If lngIndex <= 0 Then lngIndex = strXmlValue.LastIndexOf("\"c)

                        ' A value with no separator after its first character, such as "a.pdf" or
                        ' "/a.pdf", is skipped entirely and adds neither a column nor values.
                        If lngIndex > 0 Then
                            ' Both halves are quoted and embedded quotes are doubled, so
                            ' "O'Brien/x.pdf" becomes "'O''Brien','x.pdf'". Each entry adds two
                            ' values but only one column text, so that text must cover both
                            ' columns for the lists to line up.
                            strXmlValue = "'" & strXmlValue.Substring(0, lngIndex).Replace("'", "''") & "','" & strXmlValue.Substring(lngIndex + 1).Replace("'", "''") & "'"

                            '---Begining of the string: the "urlvirtmp_tmptype" database field name
                            If p_strSQLInsertB.Length = 0 Then
                                p_strSQLInsertB.Append(strXmlNodeElmnt.ToString)
                            Else
                                p_strSQLInsertB.Append(",")
                                p_strSQLInsertB.Append(strXmlNodeElmnt.ToString)
                            End If

                            '---End of the string: the "url_or_path" and "file_name" corresonding atabase value
                            If p_strSQLInsertE.Length = 0 Then
                                p_strSQLInsertE.Append(strXmlValue.ToString)
                            Else
                                p_strSQLInsertE.Append(",")
                                p_strSQLInsertE.Append(strXmlValue.ToString)
                            End If
                        End If
                    End If

                End If
            End While

            objXmlReaderConf = Nothing
            strXmlNodeElmnt = Nothing
            strXmlValue = Nothing
            strBaseElmntPath = Nothing

        Catch ex As Exception
            ' Locals are released before the error is reported. After a failure, the builders may
            ' already hold part of the columns and values.
            objXmlReaderConf = Nothing
            strXmlNodeElmnt = Nothing
            strXmlValue = Nothing
            strBaseElmntPath = Nothing
            objXmlNode = Nothing

            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[1060]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1060]" & ex.Message)
            End If
        End Try
    End Sub
#End Region

#Region "Determine corresponding value in XML and corresponding field value from database for BENEF table"
    ''' <summary>
    ''' Builds the columns and values of a BENEF insert from the config subtree. Unlike the URL
    ''' method, every "name" entry adds a column and a value, even an empty one. Fields not read
    ''' from the XML come from m_SetHiddenValueBenef. Every value then goes through m_CtrlI and then
    ''' FormatValue before it is appended under the same comma rule.
    ''' </summary>
    Private Sub m_GetValueFromXmlForBenefTmp(ByVal p_strConfXmlPath As String, _
                                             ByRef p_objXmlDoc As XPathNavigator, _
                                             ByRef p_strSQLInsertB As StringBuilder, _
                                             ByRef p_strSQLInsertE As StringBuilder, _
                                             ByRef p_oCmd As Command, _
                                             ByVal p_strVirType As String, _
                                             ByVal p_strLevel As String)

        Dim objXmlReaderConf As Xml.XmlReader
        Dim objXmlNode As XPathNavigator = Nothing

        Dim strXmlDbName As String
        Dim strXmlValue As String = Nothing

        Dim strBaseElmntPath As String = Nothing
        Dim strTypeConvert As String = Nothing

        Try
            objXmlReaderConf = NavXmlImpConfigFile.SelectSingleNode(p_strConfXmlPath).ReadSubtree

            While objXmlReaderConf.Read
                If String.Compare(objXmlReaderConf.Name, "name") = 0 Then
                    Dim strXmlExist As String = objXmlReaderConf.GetAttribute("v", "")
                    strTypeConvert = objXmlReaderConf.GetAttribute("type", "")
                    strBaseElmntPath = objXmlReaderConf.GetAttribute("p", "")
                    strXmlValue = ""
                    strXmlDbName = objXmlReaderConf.ReadString

                    ' When v is not "1", the XPath in p is not evaluated. Instead it is passed to
                    ' m_SetHiddenValueBenef as the fragment to match, starting from an empty
                    ' value, and a path it does not recognise leaves "".
                    If String.Compare(strXmlExist, "1") = 0 Then
                        objXmlNode = p_objXmlDoc.SelectSingleNode(strBaseElmntPath)
                        If objXmlNode IsNot Nothing Then
                            strXmlValue = objXmlNode.Value.Trim
                        End If
                        objXmlNode = Nothing
                    Else
                        m_SetHiddenValueBenef(strXmlValue, strBaseElmntPath)
                    End If

                    ' Control runs before formatting, so m_CtrlI sees the trimmed raw text, and
                    ' FormatValue receives whatever m_CtrlI leaves, together with the entry's type
                    ' attribute.
                    m_CtrlI(strBaseElmntPath, strXmlValue, p_oCmd, "benef", p_strLevel)
                    MyBase.FormatValue(strXmlValue, strTypeConvert)

                    '---Begining of the string: the database field name
                    If p_strSQLInsertB.Length = 0 Then
                        p_strSQLInsertB.Append(strXmlDbName.ToString)
                    Else
                        p_strSQLInsertB.Append(",")
                        p_strSQLInsertB.Append(strXmlDbName.ToString)
                    End If

                    '---End of the string: the corresponding database value
                    If p_strSQLInsertE.Length = 0 Then
                        p_strSQLInsertE.Append(strXmlValue.ToString)
                    Else
                        p_strSQLInsertE.Append(",")
                        p_strSQLInsertE.Append(strXmlValue.ToString)
                    End If
                End If
            End While

            objXmlReaderConf = Nothing
            strXmlDbName = Nothing
            strXmlValue = Nothing
            strBaseElmntPath = Nothing
            strTypeConvert = Nothing

        Catch ex As Exception
            objXmlReaderConf = Nothing
            strXmlDbName = Nothing
            strXmlValue = Nothing
            strBaseElmntPath = Nothing
            strTypeConvert = Nothing

            objXmlNode = Nothing

            ' [1009] marks this method's failures. Only the first failure reported carries the
            ' stack trace.
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[1009]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1009]" & ex.Message)
            End If
        End Try
    End Sub
#End Region

End Class
