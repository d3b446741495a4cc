' Imports payments from an XML file into the database as one batch. The file is opened through
' SERVEROBRLib.FastXmlFile, m_GetXmlAttrib reads the payment_list attributes, and m_CreateBatchId
' receives them. Each payment element is then wrapped in its own small XML document and passed to
' m_RecordFromObject as an XPath navigator. All database statements share one ADODB connection and
' one transaction, and the per-payment loop and the follow-up VIR_TMP, PAYBATCH and CutOffTime
' updates run after a wait on g_Semaphore. A positive row count from the first VIR_TMP update
' later leads to APRUN.AssoBatchWithAp.
Imports System.Data.SqlClient
Imports PAYMENT.ImportFromFile
Imports System.Text
Imports System.Diagnostics
Imports ADODB
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports VB = Microsoft.VisualBasic


Partial Public Class ImplIMP
    Inherits BASE


#Region "DECLARATION"

#Region "ERROR CONSTANTS"

#End Region

#End Region

#Region "VIR_TMP CREATION"
    ''' <summary>
    ''' Get all xml attributes of the XML file
    ''' </summary>
    ''' <param name="p_objXmlFastDoc"></param>
    ''' <param name="p_strXmlAttrib"></param>
    ''' <remarks></remarks>
    Private Sub m_GetXmlAttrib(ByRef p_objXmlFastDoc As SERVEROBRLib.FastXmlFile,
                                ByRef p_strXmlAttrib As String)
        '---
        Dim strList As String
        '- Get information about the current node
        strList = CStr(p_objXmlFastDoc.FirstAttributesValue("payment_list"))
        '- retrieve the values of mandatory attributes, processing order is originating application, description , xml file's id_file
        If String.IsNullOrEmpty(strList) Then
            ' With no attribute text, the three expected attributes are written empty so that the
            ' batch creation still gets origin_application, description and idfile.
            p_strXmlAttrib = "origin_application="""" description="""" idfile="""""
        Else
            ' Only a match after the first character counts as present. Otherwise an empty idfile
            ' attribute is appended, so "origin_application=""X""" becomes
            ' "origin_application=""X"" idfile=""""".
            If strList.IndexOf("idfile") > 0 Then
                p_strXmlAttrib = strList
            Else
                p_strXmlAttrib = strList & " idfile="""""
            End If
        End If
        '---
    End Sub
    ''' <summary>
    ''' record creation (batchid and transaction) and load data
    ''' </summary>
    ''' <param name="p_strVirType">vts /ts /svts /tsi</param>
    ''' <param name="p_strLevel">TRN, LOT</param>
    ''' <param name="p_strXmlFile"></param>
    ''' <param name="p_iNbOfRecord"></param>
    ''' <param name="p_lngIdBatch"></param>
    ''' <remarks></remarks>
    Public Sub ImplRecordFromXmlFile(ByVal p_strVirType As String, ByVal p_strLevel As String,
                                        ByVal p_strXmlFile As String, ByRef p_iNbOfRecord As Integer,
                                        ByRef p_lngIdBatch As Long)

        '----
        Dim strInstruction As New StringBuilder("", 8192)
        ' Holds the current payment fragment returned by FirstXMLValue or NextXMLValue, and the
        ' loop stops when its text is empty.
        Dim objTmpPayment As Object = Nothing
        Dim iNbBatch As Integer
        Dim xmlFileDocument As SERVEROBRLib.FastXmlFile = Nothing

        Dim lorriraDbConnection As New ADODB.Connection
        Dim lorriraDbCommand As New ADODB.Command
        Dim strXmlAttrib As String = Nothing
        ' Receives the records-affected count of the VIR_TMP status update. It stays Nothing when
        ' that update is not executed, which is why the AP_RUN check tests for Nothing first.
        Dim strParameter As Object = Nothing
        Dim tId As Integer = 0
        ' Records whether WaitOne obtained g_Semaphore, so that Release is only called after a
        ' successful wait.
        Dim rightLocked As Boolean
        Dim ndTmpPayment As System.Xml.XPath.XPathNavigator = Nothing
        Dim inputStreamForXpathDocument As MemoryStream = Nothing
        ' Encodes each wrapped fragment as UTF-8 bytes to match the encoding declared in the XML
        ' header built in the loop.
        Dim UTF8EncodingForoutputStream As New UTF8Encoding   'used to create inputStreamForXpathDocument

        Try

            '-
            xmlFileDocument = New SERVEROBRLib.FastXmlFile

            xmlFileDocument.SetDoc(p_strXmlFile)
            ' Returns -1 and 0 are reported through RaiseComException with different error
            ' constants, before any connection is opened.
            iNbBatch = xmlFileDocument.GetNumberofXMLTag("payment")
            If iNbBatch = -1 Then
                RaiseComException(ERROR1)
            ElseIf iNbBatch = 0 Then
                RaiseComException(ERROR2)
            End If

            'Retrieve the attributes of the payment_list tag of the XML file
            'to create it in PAYBACH table
            '------
            m_GetXmlAttrib(xmlFileDocument, strXmlAttrib)
            '------
            objTmpPayment = xmlFileDocument.FirstXMLValue("payment")

            ' The command is prepared first and is attached to the connection only after the
            ' transaction has begun.
            InitCommand(lorriraDbCommand, True)


            ' The client cursor location and the optional read-uncommitted isolation level are set
            ' before Open, and the isolation level applies only when Dsn_FiType is 1.
            lorriraDbConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            If Dsn_FiType = 1 Then
                lorriraDbConnection.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            lorriraDbConnection.Open(Dsn_Fi)

            ' InitConnection runs on the already opened connection, before the transaction starts.
            InitConnection(lorriraDbConnection)

            '-- lock specifique pour les tables PAYBATCH / VIR_TMP
            tId = lorriraDbConnection.BeginTrans()

            ' Binding the command after BeginTrans makes the batch creation, every payment insert
            ' and the later updates part of the single transaction committed further down.
            lorriraDbCommand.ActiveConnection = lorriraDbConnection

            'create the idbatch in PAYBATCH
            m_CreateBatchId(lorriraDbCommand, p_lngIdBatch, p_strXmlFile, strXmlAttrib, p_strLevel, p_strVirType)

            '-- mutex on all eb_appli.dll instance
            rightLocked = g_Semaphore.WaitOne(TIMEOUT, False)

            ' The inner handler releases the semaphore when it was acquired, then passes the
            ' message to RaiseComException.
            Try
                ' Each fragment, such as "<payment>...</payment>", becomes "<?xml
                ' ...?><payment_list><payment>...</payment></payment_list>", giving XPathDocument
                ' a single root element to load.
                While objTmpPayment.ToString <> ""
                    strInstruction.Append("<?xml version=""1.0"" encoding=""UTF-8""?>")
                    strInstruction.Append("<payment_list>")
                    strInstruction.Append(objTmpPayment.ToString)
                    strInstruction.Append("</payment_list>")
                    '-------
                    inputStreamForXpathDocument = New MemoryStream(UTF8EncodingForoutputStream.GetBytes(strInstruction.ToString), True)    'initialise the memoryStream used to create Xpathdocument
                    ' A fresh XPathDocument is loaded per payment, so the navigator handed to
                    ' m_RecordFromObject sees only the current payment.
                    Dim objMyPathdoc As New XPathDocument(inputStreamForXpathDocument)                      'load the XpathDocument from the outputstream
                    ndTmpPayment = objMyPathdoc.CreateNavigator                                             'create a navigator for the document
                    '-------

                    m_RecordFromObject(p_strVirType, p_strLevel, ndTmpPayment, p_lngIdBatch, lorriraDbCommand)

                    ' Counts loaded payments. A count of zero after the loop resets p_lngIdBatch
                    ' to 0.
                    p_iNbOfRecord = p_iNbOfRecord + 1
                    ' Clearing the builder keeps the next payment from being appended after the
                    ' previous one's XML.
                    strInstruction.Remove(0, strInstruction.Length)
                    objTmpPayment = Nothing
                    '--------
                    inputStreamForXpathDocument.Dispose()
                    inputStreamForXpathDocument = Nothing
                    ndTmpPayment = Nothing
                    '--------
                    objTmpPayment = xmlFileDocument.NextXMLValue
                End While

                ' The file is closed once NextXMLValue has produced an empty value.
                xmlFileDocument.CloseDoc()

                '-- update VIR_TMP status
                If String.Compare(p_strLevel, "TRN") = 0 AndAlso
                    String.Compare(p_strVirType.ToString, "op") <> 0 AndAlso String.Compare(p_strVirType.ToString, "vts") <> 0 Then
                    ' This runs only for level TRN and types other than op and vts. It sets STATUS
                    ' 12 on this entity's batch rows whose BANKEMET entity or ACCT_FROM account is
                    ' flagged AS_TRANSITION.
                    lorriraDbCommand.CommandText = "UPDATE VIR_TMP SET STATUS = 12 WHERE (BANKEMET = (SELECT VPNAME FROM ENTITE E WHERE E.VPNAME=VIR_TMP.BANKEMET and E.AS_TRANSITION = 1) Or ACCT_FROM = (SELECT COMPTE FROM CPTE C WHERE C.COMPTE = VIR_TMP.ACCT_FROM and C.AS_TRANSITION_CPTE = 1)) AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "' AND IDBATCH = " & p_lngIdBatch.ToString

                    Call lorriraDbCommand.Execute(strParameter, System.Reflection.Missing.Value)
                    ' When at least one row matched, the batch status becomes 6 and a
                    ' STATUS_PAYBATCH history row records the change with the current user.
                    If CLng(strParameter) > 0 Then
                        lorriraDbCommand.CommandText = "UPDATE PAYBATCH SET STATUS = 6 WHERE IDBATCH = " & p_lngIdBatch.ToString
                        Call lorriraDbCommand.Execute(System.Reflection.Missing.Value, System.Reflection.Missing.Value, ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                        'Insert of PAYBATCH Status_Change
                        lorriraDbCommand.CommandText = "INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) values (" & p_lngIdBatch.ToString & ",6,{fn now()},'" & Replace(User_Name, "'", "''") & "',N'" & FullUser_Name.Replace("'", "''") & "')"
                        Call lorriraDbCommand.Execute(System.Reflection.Missing.Value, System.Reflection.Missing.Value, ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    End If
                End If

                '-- Dt-Execution & Value
                If String.Compare(p_strVirType.ToString, "op") <> 0 Then
                    ' OP_DATE is copied into OP_DATE_INIT before the execution-date calculation
                    ' runs, so the pre-calculation value is kept.
                    lorriraDbCommand.CommandText = "UPDATE VIR_TMP SET OP_DATE_INIT = OP_DATE WHERE VPNAME = '" & Replace(Entity_Name, "'", "''") & "' AND IDBATCH = " & p_lngIdBatch.ToString()
                    Call lorriraDbCommand.Execute(System.Reflection.Missing.Value, System.Reflection.Missing.Value, ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    Dim objCutOffTime As New CutOffTime
                    objCutOffTime.EntityName = Entity_Name
                    objCutOffTime.UserName = User_Name
                    objCutOffTime.FullUserName = FullUser_Name
                    objCutOffTime.Dsn_Fi = Dsn_Fi
                    ' The where text limits the calculation to this batch, e.g. batch 42 gives "
                    ' IDBATCH = 42". It runs on the transaction's connection.
                    objCutOffTime._CalculDateExecutionVirTmpByWhere(lorriraDbCommand.ActiveConnection, " IDBATCH = " & p_lngIdBatch.ToString)
                End If
                If String.Compare(p_strVirType.ToString, "op") <> 0 Then
                    ' VAL_DATE is filled from OP_DATE only where it is still null, then the value
                    ' date is derived from the execution date for the same batch.
                    lorriraDbCommand.CommandText = "UPDATE VIR_TMP SET VAL_DATE = OP_DATE WHERE VAL_DATE IS NULL AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "' AND IDBATCH = " & p_lngIdBatch.ToString()
                    Call lorriraDbCommand.Execute(System.Reflection.Missing.Value, System.Reflection.Missing.Value, ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    Dim objCutOffTime As New CutOffTime
                    objCutOffTime.EntityName = Entity_Name
                    objCutOffTime.UserName = User_Name
                    objCutOffTime.FullUserName = FullUser_Name
                    objCutOffTime.Dsn_Fi = Dsn_Fi
                    objCutOffTime._CalculDateValueFromExecuteDateVirTmpByWhere(lorriraDbCommand.ActiveConnection, " IDBATCH = " & p_lngIdBatch.ToString)
                End If

                ' The commit happens only after every insert and update has succeeded. Failures
                ' reach the outer handler, where FreeDbContext receives the transaction id.
                lorriraDbConnection.CommitTrans()

                lorriraDbCommand = Nothing
                lorriraDbConnection.Close()
                lorriraDbConnection = Nothing

                ' The semaphore is released after the commit, so other instances wait until this
                ' batch is complete.
                If rightLocked Then
                    g_Semaphore.Release()
                End If
            Catch ex As Exception
                If rightLocked Then
                    g_Semaphore.Release()
                End If
                RaiseComException(ex.Message)
            End Try

            '-- no file reading no batchid creation
            If p_iNbOfRecord = 0 Then p_lngIdBatch = 0

            'If the batchId is associated with a virement then call AP_RUN
            Try
                ' Any exception from the AP_RUN association is ignored by the empty handler, and
                ' the committed batch stays in place.
                If Not strParameter Is Nothing AndAlso CLng(strParameter) > 0 Then
                    Dim objAPRUN As New APRUN
                    objAPRUN.DsnFi = Dsn_Fi
                    objAPRUN.AssoBatchWithAp(0)
                End If
            Catch ex As Exception

            End Try
            '
            objTmpPayment = Nothing
            strInstruction = Nothing
            xmlFileDocument = Nothing
            UTF8EncodingForoutputStream = Nothing
            '
        Catch ex As Exception
            Dim tmpRecordset As ADODB.Recordset = Nothing
            ' FreeDbContext gets the command, the connection and the transaction id from
            ' BeginTrans, with an empty recordset.
            Call FreeDbContext(tmpRecordset, lorriraDbCommand, lorriraDbConnection, tId)
            If xmlFileDocument IsNot Nothing Then
                xmlFileDocument.CloseDoc()
            End If
            objTmpPayment = Nothing
            strInstruction = Nothing
            xmlFileDocument = Nothing
            UTF8EncodingForoutputStream = Nothing
            ndTmpPayment = Nothing
            ' WriteStackTrace is shared state. Only the first failure appends the stack trace
            ' inside XML comment markers, and later failures report just the message with the
            ' [1000] prefix.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[1000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1000] " & ex.Message)
            End If
        End Try
    End Sub

#End Region

End Class
