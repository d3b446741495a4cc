' Splits an incoming payment XML file into several output files, one per group of payments that
' share an entity, a transaction category and optionally chosen extra fields. ImplSplitXmlFile
' first records the source file in PAYORIFILE through m_SaveOriFile to obtain an IDFILE, and asks
' m_IsCp whether the importing entity is a payment center. It then walks the payment elements
' through the FastXmlFile reader and loads each one into an XmlDocument to read its fields by
' XPath. Each payment either opens a new group file or is appended to an existing one, with
' m_IsFiOfCp checking the ordering customer and m_IsInFolder checking the target path. When all
' payments are written, it closes the root element of each group file and returns the group file
' paths joined by "?". Errors are reported through RaiseComException with a numeric code, and the
' stack trace is added only while the shared WriteStackTrace flag is still False.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System

Partial Public Class ImplAPRUN
    Inherits BASE

#Region "Private constants declarations"
    ''' <summary>
    ''' Messages for the two failure results of GetNumberofXMLTag: -1 for a badly formed file and 0
    ''' for a file with no payment element.
    ''' </summary>
    Private Const ERROR1 As String = "Xml file is not well formed."
    Private Const ERROR2 As String = "Xml file does not contain payment tag."
#End Region
#Region "constructor & destructor"

#End Region

#Region "Private methods declaration"

    ''' <summary>
    ''' Builds the attribute text placed inside the opening payment_list tag of each output file, so
    ''' every split file keeps the source's attributes and carries the IDFILE from PAYORIFILE; the
    ''' result comes back through the ByRef p_strXmlAttrib.
    ''' </summary>
    Private Sub GetXmlAttrib(ByRef p_objXmlFastDoc As SERVEROBRLib.FastXmlFile, ByRef p_strXmlAttrib As String, ByVal p_lngIdFile As Long)
        Dim l_strXmlAttribVal As String

        l_strXmlAttribVal = p_objXmlFastDoc.FirstAttributesValue("payment_list")

        ' When the source has no attributes, defaults are emitted with empty origin_application
        ' and description; for example, idfile 42 gives origin_application="" description=""
        ' idfile="42".
        If String.IsNullOrEmpty(l_strXmlAttribVal) = True Then
            p_strXmlAttrib = "origin_application=""" & """ description=""" & """ idfile=""" & p_lngIdFile.ToString & """"
        Else
            ' The source attributes are copied as they are, and idfile is added after a single
            ' space.
            p_strXmlAttrib = l_strXmlAttribVal & " idfile=""" & p_lngIdFile.ToString & """"
        End If

    End Sub

    ''' <summary>
    ''' Inserts one PAYORIFILE row describing the source file: its path, a random number, the insert
    ''' time, the file's creation, write and access times, and its size. It then reads back the
    ''' IDFILE the database assigned and returns it. The caller runs both statements inside its
    ''' transaction.
    ''' </summary>
    Private Function m_SaveOriFile(ByVal p_strXmlFile As String, ByRef p_oCmd As ADODB.Command) As Long

        Dim l_strSQL As New System.Text.StringBuilder("", 512)
        Dim l_datCurrentDate As New DateTime
        Dim l_rndRandom As New Random
        Dim l_strCurrentDate As String
        Dim l_strRandom As String = Nothing
        Dim l_finPayFile As System.IO.FileInfo = Nothing

        m_SaveOriFile = 0

        Try

            l_datCurrentDate = DateTime.Now()
            ' The custom format writes an ODBC timestamp escape of the form {ts 'yyyy-MM-dd
            ' HH:mm:ss'}, where the backslashes escape t, s and the quotes. Invariant culture
            ' keeps the separators fixed. The same literal is reused in the SELECT below, so the
            ' insert and the lookup compare identical second-precision values.
            l_strCurrentDate = l_datCurrentDate.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            ' The bound passed to Next is the object's hash code masked to a non-negative value.
            ' Together with the timestamp, this number is the key used to find the inserted row
            ' again, because the INSERT itself returns no IDFILE.
            l_strRandom = l_rndRandom.Next(l_rndRandom.GetHashCode And Integer.MaxValue).ToString
            l_finPayFile = New System.IO.FileInfo(p_strXmlFile)

            l_strSQL.Append("INSERT INTO PAYORIFILE (FILENAME,RANDOM,DATE_TIME_CREAT,FILECREATED,FILEMODIFIED,FILEACCESSED,FILESIZE) VALUES ('")
            ' The path goes into a quoted SQL literal, so each single quote is doubled.
            l_strSQL.Append(Replace(p_strXmlFile, "'", "''"))
            l_strSQL.Append("',")
            l_strSQL.Append(l_strRandom)
            l_strSQL.Append(",")
            l_strSQL.Append(l_strCurrentDate)
            l_strSQL.Append(",")
            l_strSQL.Append(l_finPayFile.CreationTime.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo))
            l_strSQL.Append(",")
            l_strSQL.Append(l_finPayFile.LastWriteTime.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo))
            l_strSQL.Append(",")
            l_strSQL.Append(l_finPayFile.LastAccessTime.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo))
            l_strSQL.Append(",")
            l_strSQL.Append(l_finPayFile.Length.ToString)
            l_strSQL.Append(")")

            ' The text is copied into the command before the builder is cleared, so clearing does
            ' not affect the command.
            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)
            p_oCmd.Execute()

            p_oCmd.CommandText = "select IDFILE from PAYORIFILE where RANDOM = " & l_strRandom & " AND DATE_TIME_CREAT = " & l_strCurrentDate.ToString

            ' The first column of the first returned row is converted to Long; if the query
            ' returns no row, reading Fields(0) fails and the catch reports code 12009.
            m_SaveOriFile = CLng(p_oCmd.Execute().Fields(0).Value)

            l_finPayFile = Nothing
            l_datCurrentDate = Nothing
            l_rndRandom = Nothing

        Catch ex As Exception

            l_strSQL = Nothing
            l_finPayFile = Nothing
            l_datCurrentDate = Nothing
            l_rndRandom = Nothing
            ' WriteStackTrace is shared state: only the first error reported adds the stack trace
            ' inside an XML comment marker, while later reports, such as the outer 12001 that
            ' wraps this one, carry only the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[" & "12009" & "]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[" & "12009" & "]" & ex.Message)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Reads IS_CP from the ENTITE row whose VPNAME is the importing entity; ImplSplitXmlFile uses
    ''' True to accept payments whose ordering customer is another entity served by this one.
    ''' </summary>
    Private Function m_IsCp(ByRef p_oCmd As ADODB.Command) As Boolean

        Dim l_strSQL As New System.Text.StringBuilder("", 256)

        m_IsCp = False

        Try
            l_strSQL.Append("SELECT IS_CP FROM ENTITE WHERE VPNAME = '")
            l_strSQL.Append(Replace(Me.Entity_Name, "'", "''"))
            l_strSQL.Append("'")
            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)

            p_oCmd.Execute()
            ' A missing row or a null IS_CP makes the read or the CBool conversion fail, which is
            ' reported as 12010.
            m_IsCp = CBool(p_oCmd.Execute().Fields(0).Value)

            l_strSQL = Nothing

        Catch ex As Exception
            l_strSQL = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[" & "12010" & "]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[" & "12010" & "]" & ex.Message)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Tells whether a generated file path lies directly in the folder given by the base path,
    ''' ignoring case.
    ''' </summary>
    Private Function m_IsInFolder(ByVal p_strBasePath As String, ByVal p_strFileName As String) As Boolean
        ' "_" is appended so that a base ending in a separator still resolves to a file inside
        ' that folder: "C:\out\" becomes "C:\out\_", whose directory is "C:\out". A base without a
        ' trailing separator acts as a folder plus a file-name prefix. An entity or user name
        ' containing a separator or ".." changes the generated file's directory, so the comparison
        ' fails.
        Dim l_strBaseDir As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(p_strBasePath & "_"))
        Dim l_strFileDir As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(p_strFileName))
        Return String.Equals(l_strBaseDir, l_strFileDir, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' True when ENTITE holds a row whose VPNAME is p_strEntity and whose NAME_CP is the importing
    ''' entity, meaning the importer acts as payment center for that ordering customer.
    ''' </summary>
    Private Function m_IsFiOfCp(ByVal p_strEntity As String, ByRef p_oCmd As ADODB.Command) As Boolean

        Dim l_strSQL As New System.Text.StringBuilder("", 256)
        Dim l_lngCount As Integer

        m_IsFiOfCp = False

        Try
            l_strSQL.Append("SELECT count(*) As NUM FROM ENTITE WHERE VPNAME = '")
            l_strSQL.Append(Replace(p_strEntity, "'", "''"))
            l_strSQL.Append("' AND NAME_CP = '")
            l_strSQL.Append(Replace(Me.Entity_Name, "'", "''"))
            l_strSQL.Append("'")
            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)

            p_oCmd.Execute()
            l_lngCount = CInt(p_oCmd.Execute().Fields(0).Value)

            ' Any count above zero is a match, so duplicate ENTITE rows do not change the result.
            If l_lngCount <> 0 Then
                m_IsFiOfCp = True
            End If

            l_strSQL = Nothing

        Catch ex As Exception
            l_strSQL = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[" & "12011" & "]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[" & "12011" & "]" & ex.Message)
            End If
        End Try
    End Function

#End Region

#Region "publics methods"

    ''' <summary>
    ''' p_strXmlFilePath is the folder or prefix for output files and p_strXmlFile is the source.
    ''' The first four characters of p_strOption switch extra grouping keys, and p_strVirType set to
    ''' "OP" takes the entity from the ordering customer. The method returns the output paths
    ''' separated by "?".
    ''' </summary>
    Public Function ImplSplitXmlFile(ByVal p_strXmlFilePath As String, _
                                     ByVal p_strXmlFile As String, _
                                     ByVal p_strOption As String, _
                                     ByVal p_strVirType As String) As String

        Dim l_objXmlDoc As SERVEROBRLib.FastXmlFile = New SERVEROBRLib.FastXmlFileClass
        Dim l_varXml As Object = Nothing
        Dim l_strEntity As String
        Dim l_strUser As String
        Dim l_strTranscat As String
        Dim l_strExecDate As String
        Dim l_strCurrency As String
        Dim l_strIssuingBank As String
        Dim l_strPriority As String
        Dim l_strXmlHead As String
        Dim l_strXmlData As New System.Text.StringBuilder("", 8192)
        Dim l_domedoc As New System.Xml.XmlDocument
        Dim l_objNav As System.Xml.XPath.XPathNavigator = Nothing
        Dim l_dtENT As New DataTable("ENT")
        Dim l_dcEntity As DataColumn = Nothing
        Dim l_drwEnt As DataRow()
        Dim l_drwENT_New As DataRow = Nothing
        Dim l_strSelect As New System.Text.StringBuilder("", 512)
        Dim l_NewGiud As New Guid
        Dim l_strNewName As New System.Text.StringBuilder("", 4096)
        Dim l_strName() As String
        Dim l_intLoop As Integer
        Dim l_strXmlAttrib As String = ""
        Dim l_lngIdFile As Long
        Dim l_objCon As ADODB.Connection = New ADODB.ConnectionClass
        Dim l_objRs As ADODB.Recordset = Nothing
        Dim l_objCmd As ADODB.Command = New ADODB.CommandClass
        Dim l_blnExecDate As Boolean
        Dim l_blnCurrency As Boolean
        Dim l_blnIssuingBank As Boolean
        Dim l_blnPriority As Boolean
        Dim l_intXmlTagNumber As Integer
        Dim l_intCounter As Integer = 0
        Dim l_lngiTrans As Integer
        Dim l_blnTrans As Boolean = False

        ImplSplitXmlFile = ""

        Try
            ' A null XmlResolver stops LoadXml from resolving external DTDs or entities referenced
            ' by a payment fragment.
            l_domedoc.XmlResolver = Nothing
            l_strExecDate = Nothing
            l_strCurrency = Nothing
            l_strIssuingBank = Nothing
            l_strPriority = Nothing

            '-------- Init command
            Me.InitCommand(l_objCmd, True)

            '-------- Connect to Payment DB
            l_objCon.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' The client-side cursor location is set before Open; Dsn_Fi comes from the base
            ' class.
            l_objCon.Open(Dsn_Fi)
            Me.InitConnection(l_objCon)

            '-------- Create cols of temporary table
            l_dcEntity = New DataColumn("Entity")
            l_dcEntity.DataType = System.Type.GetType("System.String")
            l_dtENT.Columns.Add(l_dcEntity)
            l_dcEntity = Nothing
            l_dcEntity = New DataColumn("TransactionCategory")
            l_dcEntity.DataType = System.Type.GetType("System.String")
            l_dtENT.Columns.Add(l_dcEntity)
            l_dcEntity = Nothing
            l_dcEntity = New DataColumn("FileName")
            l_dcEntity.DataType = Type.GetType("System.String")
            l_dtENT.Columns.Add(l_dcEntity)
            l_dcEntity = Nothing

            ' Each of the first four characters of p_strOption enables one grouping column when it
            ' is exactly "Y": position 0 is execution date, 1 currency, 2 issuing bank and 3
            ' priority. For example, "YNNY" also groups by execution date and priority. A string
            ' shorter than four characters makes Substring throw, which is reported as 12001.
            If String.Compare(p_strOption.Substring(0, 1), "Y") = 0 Then
                l_dcEntity = New DataColumn("ExecutionDate")
                l_dcEntity.DataType = Type.GetType("System.String")
                l_dtENT.Columns.Add(l_dcEntity)
                l_dcEntity = Nothing
                l_blnExecDate = True
            Else
                l_blnExecDate = False
            End If
            If String.Compare(p_strOption.Substring(1, 1), "Y") = 0 Then
                l_dcEntity = New DataColumn("Currency")
                l_dcEntity.DataType = Type.GetType("System.String")
                l_dtENT.Columns.Add(l_dcEntity)
                l_dcEntity = Nothing
                l_blnCurrency = True
            Else
                l_blnCurrency = False
            End If
            If String.Compare(p_strOption.Substring(2, 1), "Y") = 0 Then
                l_dcEntity = New DataColumn("IssuingBank")
                l_dcEntity.DataType = Type.GetType("System.String")
                l_dtENT.Columns.Add(l_dcEntity)
                l_dcEntity = Nothing
                l_blnIssuingBank = True
            Else
                l_blnIssuingBank = False
            End If
            If String.Compare(p_strOption.Substring(3, 1), "Y") = 0 Then
                l_dcEntity = New DataColumn("Priority")
                l_dcEntity.DataType = Type.GetType("System.String")
                l_dtENT.Columns.Add(l_dcEntity)
                l_dcEntity = Nothing
                l_blnPriority = True
            Else
                l_blnPriority = False
            End If


            ' Only the PAYORIFILE insert and the IDFILE lookup run inside this transaction.
            l_lngiTrans = l_objCon.BeginTrans()

            l_objCmd.ActiveConnection = l_objCon

            'get id file
            l_lngIdFile = m_SaveOriFile(p_strXmlFile, l_objCmd)

            ' The PAYORIFILE row is committed before any payment is read, so it stays even if
            ' splitting fails later. The handle is then set to 0 because the catch block passes
            ' l_lngiTrans to FreeDbContext.
            l_objCon.CommitTrans()
            l_lngiTrans = 0

            'check cp
            l_blnTrans = m_IsCp(l_objCmd)

            '-------- Set xml file
            l_objXmlDoc.SetDoc(p_strXmlFile)

            ' The payments are counted before any is read: -1 signals malformed XML and 0 signals
            ' no payment element.
            l_intXmlTagNumber = l_objXmlDoc.GetNumberofXMLTag("payment")

            'check number of file structure not well formed error
            If l_intXmlTagNumber = -1 Then
                RaiseComException(ERROR1)

                'check number of payment 
            ElseIf l_intXmlTagNumber = 0 Then
                RaiseComException(ERROR2)
            End If

            'get xml file attributs
            Call GetXmlAttrib(l_objXmlDoc, l_strXmlAttrib, l_lngIdFile)

            'get first tag value
            l_varXml = l_objXmlDoc.FirstXMLValue("payment")

            ' The source's XML header is reused both to parse each fragment and to start each
            ' output file.
            l_strXmlHead = l_objXmlDoc.XMLHeader.ToString

            '-------- Get Entity
            Do Until String.IsNullOrEmpty(l_varXml.ToString)

                ' Each payment fragment is wrapped in the header and a payment_list root so it
                ' parses as a standalone document and the XPath paths below match.
                l_strXmlData.Append(l_strXmlHead.ToString)
                l_strXmlData.Append("<payment_list>")
                l_strXmlData.Append(l_varXml.ToString)
                l_strXmlData.Append("</payment_list>")

                l_domedoc.LoadXml(l_strXmlData.ToString)
                l_objNav = l_domedoc.CreateNavigator()

                'get entity name
                If String.Compare(p_strVirType, "OP") = 0 Then

                    ' For "OP" files the entity is the ordering customer's name; if the node is
                    ' missing, reading Value throws, which is reported as 12001.
                    l_strEntity = l_objNav.SelectSingleNode("//payment_list/payment/parties/orderingcustomer_name").Value

                    ' l_blnTrans holds the IS_CP result. A payment center may import for entities
                    ' that name it as NAME_CP, while any other importer may only import payments
                    ' of its own entity.
                    If l_blnTrans = True Then
                        If String.Compare(l_strEntity, Me.Entity_Name) <> 0 Then
                            If Not m_IsFiOfCp(l_strEntity, l_objCmd) Then
                                RaiseComException("Importing entity is not payment center of Ordering customer.")
                            End If
                        End If

                    Else

                        If String.Compare(l_strEntity, Me.Entity_Name) <> 0 Then
                            RaiseComException("Ordering customer and Importing entity should be the same.")
                        End If
                    End If


                Else

                    ' For other types the affectation entity is optional and defaults to the
                    ' importing entity.
                    If l_objNav.SelectSingleNode("//payment_list/payment/general/affectation/entity") Is Nothing Then
                        l_strEntity = Me.Entity_Name
                    Else
                        l_strEntity = l_objNav.SelectSingleNode("//payment_list/payment/general/affectation/entity").Value
                    End If

                End If

                'get Transaction category
                l_strTranscat = l_objNav.SelectSingleNode("//payment_list/payment/general/transaction_category").Value

                ' The DataTable filter always matches on transaction category and entity, with
                ' single quotes doubled so that names containing quotes still form a valid
                ' expression.
                l_strSelect.Append("TransactionCategory = '")
                l_strSelect.Append(l_strTranscat.Replace("'", "''"))
                l_strSelect.Append("' AND Entity = '")
                l_strSelect.Append(l_strEntity.Replace("'", "''"))
                l_strSelect.Append("'")

                ' Optional keys are read only when enabled. The execution date, currency and
                ' issuing bank nodes must exist, while a missing priority counts as an empty
                ' string, so payments without one are grouped together.
                If l_blnExecDate Then
                    l_strExecDate = l_objNav.SelectSingleNode("//payment_list/payment/transfer/execution_date").Value
                    l_strSelect.Append("AND ExecutionDate = '")
                    l_strSelect.Append(l_strExecDate.Replace("'", "''"))
                    l_strSelect.Append("'")
                End If
                If l_blnCurrency Then
                    l_strCurrency = l_objNav.SelectSingleNode("//payment_list/payment/transfer/currency").Value
                    l_strSelect.Append("AND Currency = '")
                    l_strSelect.Append(l_strCurrency.Replace("'", "''"))
                    l_strSelect.Append("'")
                End If
                If l_blnIssuingBank Then
                    l_strIssuingBank = l_objNav.SelectSingleNode("//payment_list/payment/parties/issuingbank_name").Value
                    l_strSelect.Append("AND IssuingBank = '")
                    l_strSelect.Append(l_strIssuingBank.Replace("'", "''"))
                    l_strSelect.Append("'")
                End If
                If l_blnPriority Then
                    If l_objNav.SelectSingleNode("//payment_list/payment/instructions/priority") Is Nothing Then
                        l_strPriority = ""

                    Else

                        l_strPriority = l_objNav.SelectSingleNode("//payment_list/payment/instructions/priority").Value
                    End If

                    l_strSelect.Append("AND Priority = '")
                    l_strSelect.Append(l_strPriority.Replace("'", "''"))
                    l_strSelect.Append("'")
                End If

                ' Searches the groups opened so far; at most one row matches, because a row is
                ' added only when this same filter finds none.
                l_drwEnt = l_dtENT.Select(l_strSelect.ToString)

                '--------Check if original file group exist
                '-------New file
                If l_drwEnt.Length = 0 Then
                    'get branch(user) name
                    If String.Compare(p_strVirType, "OP") = 0 Then
                        ' For a payment center importing another entity's payment, the user part
                        ' of the file name comes from the user attribute of orderingcustomer_name;
                        ' otherwise it is the current user. For other types it comes from
                        ' affectation/user when that node is present.
                        If l_blnTrans = True Then
                            If String.Compare(l_strEntity, Me.Entity_Name) <> 0 Then
                                l_strUser = l_objNav.SelectSingleNode("//payment_list/payment/parties/orderingcustomer_name/@user").Value
                            Else
                                l_strUser = Me.User_Name
                            End If
                        Else
                            l_strUser = Me.User_Name

                        End If

                    Else
                        If l_objNav.SelectSingleNode("//payment_list/payment/general/affectation/user") Is Nothing Then
                            l_strUser = Me.User_Name
                        Else
                            l_strUser = l_objNav.SelectSingleNode("//payment_list/payment/general/affectation/user").Value
                        End If

                    End If
                    l_drwENT_New = l_dtENT.NewRow()
                    l_drwENT_New.Item("Entity") = l_strEntity
                    l_drwENT_New.Item("TransactionCategory") = l_strTranscat
                    If l_blnExecDate Then
                        l_drwENT_New.Item("ExecutionDate") = l_strExecDate
                    End If
                    If l_blnCurrency Then
                        l_drwENT_New.Item("Currency") = l_strCurrency
                    End If
                    If l_blnIssuingBank Then
                        l_drwENT_New.Item("IssuingBank") = l_strIssuingBank
                    End If
                    If l_blnPriority Then
                        l_drwENT_New.Item("Priority") = l_strPriority
                    End If
                    'create a new name with path[Entity][User]Guid.xml
                    l_NewGiud = Guid.NewGuid
                    ' The name is base + [entity] + [user] + new GUID + ".xml", where Chr(91) and
                    ' Chr(93) are the brackets; for example, base "C:\out\" with entity E1 and
                    ' user U1 gives "C:\out\[E1][U1]" followed by the GUID and ".xml".
                    l_drwENT_New.Item("FileName") = p_strXmlFilePath & Chr(91) & l_strEntity & Chr(93) & Chr(91) & l_strUser & Chr(93) & l_NewGiud.ToString & ".xml"
                    l_NewGiud = Nothing

                    ' Entity and user come from the payment file, so the path is checked before
                    ' anything is written, and the group row is added only after the check passes.
                    If Not m_IsInFolder(p_strXmlFilePath, l_drwENT_New.Item("FileName").ToString) Then
                        RaiseComException("Invalid entity or user name in payment file.")
                    End If

                    'set datas in temporary datatable
                    l_dtENT.Rows.Add(l_drwENT_New)

                    ' Any file already at that path is removed so the appends below start from an
                    ' empty file.
                    If System.IO.File.Exists(l_drwENT_New.Item("FileName").ToString) = True Then
                        System.IO.File.Delete(l_drwENT_New.Item("FileName").ToString)
                    End If

                    ' The first payment of a group opens the file with the header and a
                    ' payment_list tag carrying the source attributes and idfile; the root stays
                    ' open until the loop ends. Because the file is new, UTF8 writes the byte
                    ' order mark here once, and later appends to the existing file add none.
                    System.IO.File.AppendAllText(l_drwENT_New.Item("FileName").ToString, l_strXmlHead.ToString & "<payment_list " & l_strXmlAttrib & ">" & l_varXml.ToString, System.Text.Encoding.UTF8)

                    ' Paths are collected "?"-separated in creation order; this string is both the
                    ' return value and the list of files to close.
                    If l_strNewName.Length <> 0 Then
                        l_strNewName.Append("?")
                    End If
                    l_strNewName.Append(l_drwENT_New.Item("FileName").ToString)

                    l_drwENT_New = Nothing
                Else
                    ' Later payments of the same group are appended as they are to the single
                    ' matching group's file.
                    System.IO.File.AppendAllText(l_drwEnt(0).Item("FileName").ToString, l_varXml.ToString, System.Text.Encoding.UTF8)

                End If

                ' The builders and the document are reset so the next fragment is parsed on its
                ' own.
                l_strXmlData.Remove(0, l_strXmlData.Length)
                l_strSelect.Remove(0, l_strSelect.Length)
                l_domedoc.RemoveAll()
                l_varXml = Nothing
                ' The loop ends when the reader returns an empty value after the last payment.
                l_varXml = l_objXmlDoc.NextXMLValue
            Loop

            l_strName = l_strNewName.ToString.Split(CChar("?"))


            ' Closes the root element of each group file so every output is a complete document.
            For l_intLoop = 0 To l_strName.GetLength(0) - 1
                System.IO.File.AppendAllText(l_strName(l_intLoop), "</payment_list>", System.Text.Encoding.UTF8)
            Next

            l_objXmlDoc.CloseDoc()
            l_objNav = Nothing
            l_domedoc = Nothing
            l_objXmlDoc = Nothing
            l_dtENT = Nothing
            l_strSelect = Nothing
            l_strExecDate = Nothing
            l_strCurrency = Nothing
            l_strIssuingBank = Nothing
            l_strPriority = Nothing
            l_objCmd = Nothing
            l_objCon.Close()
            l_objCon = Nothing
            ' For two groups the result looks like "path1?path2".
            ImplSplitXmlFile = l_strNewName.ToString

        Catch ex As Exception
            ' On failure the reader is closed and the database context is released through
            ' FreeDbContext. Files already written are left in place, and the error is reported
            ' with code 12001 in front of any message that already carries its own code.
            l_objXmlDoc.CloseDoc()
            l_objNav = Nothing
            l_domedoc = Nothing
            l_objXmlDoc = Nothing
            l_drwENT_New = Nothing
            l_NewGiud = Nothing
            l_varXml = Nothing
            l_dcEntity = Nothing
            l_dtENT = Nothing
            l_strNewName = Nothing
            l_strExecDate = Nothing
            l_strCurrency = Nothing
            l_strIssuingBank = Nothing
            l_strPriority = Nothing
            l_strSelect = Nothing
            FreeDbContext(l_objRs, l_objCmd, l_objCon, l_lngiTrans)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[" & "12001" & "]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[" & "12001" & "]" & ex.Message)
            End If
        End Try

    End Function


#End Region

End Class
