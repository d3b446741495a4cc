' Runs the second-level checks on a batch of imported payments and reports each outcome. ImplCheck
' opens the three XML report writers when Gen_Rpt is set, calls m_CheckRM or m_CheckTRN according
' to the level, closes the root elements and returns the success flag. m_CheckTRN first loads
' control switches from the database. It then reads the batch rows from the temporary table and
' hands each row to the control routine for its payment type, inside a transaction and under a
' shared semaphore, and finally purges the batch from that table. ImplCheckErr later counts the
' rejected payments written to the XML reject file.
Imports System.IO
Imports System.Text
Imports COMMONPAY

Partial Public Class ImplIMP
    Inherits BASE

#Region "Controles Implementation"


    ''' <summary>
    ''' Checks each temporary-table row of one batch at transaction level. MODREJPAY from
    ''' OPT_IMPORT1 selects the mode. With 1, the whole batch runs in a single database transaction
    ''' that is rolled back and abandoned at the first rejected row. With 0, or when there is no
    ''' option row, each row gets its own transaction, committed when it passes and rolled back when
    ''' it fails, and the loop goes on. p_blnSuccess is reset before every row, so on return it
    ''' holds the outcome of the last row processed.
    ''' </summary>
    Private Sub m_CheckTRN(ByVal p_strVirType As String,
                           ByVal p_lngIdBatch As Long,
                           ByRef p_hwdRptRejectFile As StreamWriter,
                           ByRef p_hwdRptSuccessFile As StreamWriter,
                           ByRef p_blnSuccess As Boolean,
                           ByRef p_hwdXmlRejectFile As StreamWriter)

        ' 1-based position of the current row, passed to the control and report routines.
        Dim lngIndex As Integer = 1
        Dim iTICTRLII As Short
        Dim hshCurRecord As New Hashtable(200)
        Dim hshRefRecord As New Hashtable(200)
        Dim strColName As New StringBuilder("", 4096)

        Dim adoRefCon As New ADODB.Connection
        Dim adoRefCmd As New ADODB.Command
        Dim adoRstRef As ADODB.Recordset = Nothing

        Dim blnIsWrongBatch As Boolean = False
        ' Level returned by BeginTrans; the outer handler hands it to FreeDbContext so an open
        ' transaction can be released.
        Dim lngTransLevel As Integer = 0
        Dim strVirTmpTable As String = ""

        Try
            ' Only the "op" type names a table here. For other types this stays empty, so the FROM
            ' clause below reads "from  VIR_TMP" and VIR_TMP is the table name itself rather than
            ' an alias of ORDERPAYDATA_TMP.
            If String.Compare(p_strVirType.ToString, "op") = 0 Then
                strVirTmpTable = "ORDERPAYDATA_TMP"
            End If

            '-------------------------------------------------'
            ' Connexion a la base, initialisation des objets  '
            '-------------------------------------------------'
            InitCommand(adoRefCmd, True)
            adoRefCon.CursorLocation = 3
            ' Read-uncommitted isolation applies only when Dsn_FiType is 1.
            If Dsn_FiType = 1 Then adoRefCon.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            adoRefCon.Open(Dsn_Fi,,, -1)
            InitConnection(adoRefCon)
            adoRefCmd.ActiveConnection = adoRefCon


            '-------------------'
            ' Flux observations '
            '-------------------'

            adoRefCmd.CommandText = "SELECT APP_ORI,APP_DESC FROM PAYBATCH WHERE IDBATCH = " & p_lngIdBatch

            ' The batch's origin application and description become attributes of the reject XML
            ' root element. ImplCheck writes only the XML declaration to that file, so when no
            ' PAYBATCH row exists no opening root is written.
            adoRstRef = adoRefCmd.Execute
            If (Not (adoRstRef.EOF)) AndAlso Gen_Rpt Then
                p_hwdXmlRejectFile.WriteLine("<root origin_application=""" & adoRstRef.Fields("APP_ORI").Value.ToString & """ description=""" & adoRstRef.Fields("APP_DESC").Value.ToString & """>")
            End If

            adoRstRef.Close()
            adoRstRef = Nothing

            adoRefCmd.CommandText = "SELECT MODREJPAY FROM OPT_IMPORT1 WHERE VPNAME = '" & Replace(Entity_Name, "'", "''") & "'"

            adoRstRef = adoRefCmd.Execute
            ' A missing option row yields mode 0, one transaction per row.
            If (Not (adoRstRef.EOF)) Then
                iTICTRLII = CShort(adoRstRef.Fields("MODREJPAY").Value)
            Else
                iTICTRLII = 0
            End If
            adoRstRef.Close()
            adoRstRef = Nothing

            '----------------------------------------'
            ' Recupération du contrôle ELIGIBILITY   '
            '----------------------------------------'

            adoRefCmd.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=3 AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'"

            ' The three CTRLKEY switches (keys 3, 4 and 5) go into class fields rather than
            ' locals, so the per-type control routines called below can see them. A missing row
            ' and a false STATUS both give 0.
            adoRstRef = adoRefCmd.Execute
            If (Not (adoRstRef.EOF)) Then

                If CBool(adoRstRef.Fields("STATUS").Value) Then
                    m_iBicCtrl = 1
                Else
                    m_iBicCtrl = 0
                End If
            Else
                m_iBicCtrl = 0
            End If
            adoRstRef.Close()
            adoRstRef = Nothing

            '-------------------------------------'
            ' Contrôle combinaison de BIC et/ou IBAN est conformes'
            '-------------------------------------'
            adoRefCmd.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=4 AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'"

            adoRstRef = adoRefCmd.Execute
            If (Not (adoRstRef.EOF)) Then

                If CBool(adoRstRef.Fields("STATUS").Value) Then
                    m_iCtrlCombiBicIban = 1
                Else
                    m_iCtrlCombiBicIban = 0
                End If
            Else
                m_iCtrlCombiBicIban = 0
            End If
            adoRstRef.Close()
            adoRstRef = Nothing

            '-------------------------------------'
            ' Contrôle longueur compte bénéficiaire
            '-------------------------------------'
            adoRefCmd.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=5 AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'"

            adoRstRef = adoRefCmd.Execute
            If (Not (adoRstRef.EOF)) Then

                If CBool(adoRstRef.Fields("STATUS").Value) Then
                    m_iCtrlIdBankCpteBenef = 1
                Else
                    m_iCtrlIdBankCpteBenef = 0
                End If
            Else
                m_iCtrlIdBankCpteBenef = 0
            End If
            adoRstRef.Close()
            adoRstRef = Nothing

            '---------------------------------------------------------'
            ' Récupération des colonnes de la tables VIRTMP           '
            ' Pour imiter le contenu des tables VIR<type>             '
            ' Alimenter la chaine avec ",<Nom.col Virement>"          '
            '---------------------------------------------------------'
            m_GetCol("//db/" & p_strVirType.ToString & "/general", strColName)
            ' m_GetCol appends to the same builder, so the order of these sections fixes the
            ' column order of the SELECT below.
            m_GetCol("//db/" & p_strVirType.ToString & "/parties", strColName)
            m_GetCol("//db/" & p_strVirType.ToString & "/transfer", strColName)
            m_GetCol("//db/" & p_strVirType.ToString & "/payment_advice", strColName)
            m_GetCol("//db/" & p_strVirType.ToString & "/instructions", strColName)
            m_GetCol("//db/" & p_strVirType.ToString & "/declaration", strColName)
            m_GetCol("//db/" & p_strVirType.ToString & "/financing", strColName)
            m_GetCol("//db/" & p_strVirType.ToString & "/unpaid", strColName)

            ' Types other than "op" also fetch IDTRSOP.
            If String.Compare(p_strVirType.ToString, "op") <> 0 Then
                strColName.Append(",IDTRSOP")
            End If


            '-------------------------------------------------------------------------'
            ' Récupération des enregistrements de VIRTMP avant traitement des Modules '
            '-------------------------------------------------------------------------'
            adoRefCmd.CommandText = "SELECT IDTRSVIR,IDBATCH," & strColName.ToString & " from " & strVirTmpTable & " VIR_TMP WHERE VPNAME = '" & Replace(Entity_Name, "'", "''") & "' AND IDBATCH = " & p_lngIdBatch.ToString

            adoRstRef = adoRefCmd.Execute

            Dim bln_WaitSemaphore As Boolean
            ' If the wait times out the work still proceeds. The flag makes sure Release is called
            ' only when the semaphore was actually acquired, on both the normal and the error
            ' path.
            bln_WaitSemaphore = BASE.g_Semaphore.WaitOne(TIMEOUT, False)

            Try
                ' <modeglobal/> marks in the success report that the batch is checked as a single
                ' unit.
                If (iTICTRLII = 1) And (Gen_Rpt) Then
                    p_hwdRptSuccessFile.WriteLine("<modeglobal/>")
                End If

                If (iTICTRLII = 1) Then
                    ' Single-batch mode: one transaction spans every row and the final purge.
                    lngTransLevel = adoRefCon.BeginTrans
                End If


                lngIndex = 1

                Do While (Not (adoRstRef.EOF))

                    Try

                        If iTICTRLII = 0 Then
                            lngTransLevel = adoRefCon.BeginTrans
                        End If

                        ' Reset per row, so a type that matches no branch below counts as a
                        ' rejection.
                        p_blnSuccess = False
                        'On recupere le Idbatch
                        SetDataToHash(hshCurRecord, hshRefRecord, adoRstRef, lngIndex)

                        ' Dispatch on the exact, case-sensitive type; the "vts" routine is the
                        ' only one that receives no success writer.
                        If String.Compare(p_strVirType, "vts") = 0 Then

                            m_CtrlII_vts(hshRefRecord, hshCurRecord, adoRefCmd, p_blnSuccess, p_hwdRptRejectFile, lngIndex, p_lngIdBatch)

                        ElseIf String.Compare(p_strVirType, "vdom") = 0 Then

                            m_CtrlII_vdom(hshRefRecord, hshCurRecord, adoRefCmd, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, lngIndex, p_lngIdBatch)

                        ElseIf String.Compare(p_strVirType, "vint") = 0 Then

                            m_CtrlII_vint(hshRefRecord, hshCurRecord, adoRefCmd, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, lngIndex, p_lngIdBatch)

                        ElseIf String.Compare(p_strVirType, "vcom") = 0 Then

                            m_CtrlII_vcom(hshRefRecord, hshCurRecord, adoRefCmd, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, lngIndex, p_lngIdBatch)

                        ElseIf String.Compare(p_strVirType, "chq") = 0 Then

                            m_CtrlII_chq(hshRefRecord, hshCurRecord, adoRefCmd, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, lngIndex, p_lngIdBatch)

                        ElseIf String.Compare(p_strVirType, "prelev") = 0 Then

                            m_CtrlII_prelev(hshRefRecord, hshCurRecord, adoRefCmd, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, lngIndex, p_lngIdBatch)

                        ElseIf String.Compare(p_strVirType, "op") = 0 Then

                            m_CtrlII_op(hshRefRecord, hshCurRecord, adoRefCmd, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, lngIndex, p_lngIdBatch)

                        End If

                        If p_blnSuccess Then
                            If (Gen_Rpt) Then
                                'Transaction Éligible Management Report
                                'writes transaction tag
                                p_hwdRptSuccessFile.WriteLine("<suc>")
                            End If

                            ' The body of the <suc> element is built from the current recordset
                            ' row.
                            m_GenXmlRptSuccess(adoRstRef, p_hwdRptSuccessFile, lngIndex, p_strVirType)

                            If (Gen_Rpt) Then
                                p_hwdRptSuccessFile.WriteLine("</suc>")
                            End If

                            If iTICTRLII = 0 Then
                                adoRefCon.CommitTrans()
                            End If
                        Else
                            Try
                                ' Failures while writing the reject entry are swallowed so the
                                ' rollback below still runs.
                                m_FillXmlRjFileTRN(iTICTRLII, hshCurRecord("IDTRSVIR").ToString, adoRefCmd, p_hwdXmlRejectFile, p_lngIdBatch, lngIndex, p_strVirType)
                            Catch
                            End Try
                            If iTICTRLII = 0 Then
                                adoRefCon.RollbackTrans()
                            End If
                            'Si en cas de rejet pour la premiere transaction on test le controle IV
                            If iTICTRLII = 1 Then
                                ' In single-batch mode the first rejection undoes every row
                                ' already processed and stops the loop; blnIsWrongBatch then
                                ' blocks the final commit.
                                adoRefCon.RollbackTrans()
                                blnIsWrongBatch = True
                                Exit Do
                            End If
                        End If

                    Catch ex As Exception
                        ' An exception from a control routine is reported as an IDS_FIL_ERROR
                        ' rejection carrying the exception text. It is then handled with the same
                        ' rollback rules as a normal rejection, and the reject-file write is
                        ' wrapped so a second failure cannot skip the rollback.
                        If Gen_Rpt Then m_GenXmlRptRejet(lngIndex, adoRstRef, "IDS_FIL_ERROR", ex.Message, p_hwdRptRejectFile, p_strVirType)
                        Try
                            If Gen_Rpt Then m_FillXmlRjFileTRN(iTICTRLII, hshCurRecord("IDTRSVIR").ToString, adoRefCmd, p_hwdXmlRejectFile, p_lngIdBatch, lngIndex, p_strVirType)
                        Catch
                        End Try
                        If iTICTRLII = 0 Then
                            adoRefCon.RollbackTrans()
                        End If
                        'Si en cas de rejet pour la premiere transaction on test le controle IV
                        If iTICTRLII = 1 Then
                            adoRefCon.RollbackTrans()
                            blnIsWrongBatch = True
                            Exit Do
                        End If

                    End Try

                    ' Advance after every row, whether it passed or was rolled back in per-row
                    ' mode.
                    lngIndex += 1
                    adoRstRef.MoveNext()

                Loop

                'on vide les collections
                hshCurRecord.Clear()
                hshRefRecord.Clear()

                'on purge les donnees du lot de la table temporaire
                m_DeleteVirTmp(p_lngIdBatch, adoRefCmd, strVirTmpTable)

                ' The purge runs before this commit, so in single-batch mode it is committed
                ' together with the rows. After a rejection the batch transaction is already
                ' rolled back, so the purge is no longer covered by it.
                If iTICTRLII = 1 AndAlso Not blnIsWrongBatch Then
                    adoRefCon.CommitTrans()
                End If

                If bln_WaitSemaphore Then
                    BASE.g_Semaphore.Release()
                End If

            Catch ex As Exception
                ' Release before raising so a failed batch does not keep holding the semaphore.
                If bln_WaitSemaphore Then
                    BASE.g_Semaphore.Release()
                End If
                RaiseComException(ex.Message)
            End Try

            hshCurRecord = Nothing
            hshRefRecord = Nothing

            ' The recordset stays open through the loop and is closed here only on the normal
            ' path; the outer handler releases it through FreeDbContext.
            adoRstRef.Close()
            adoRstRef = Nothing
            adoRefCmd = Nothing
            adoRefCon.Close()
            adoRefCon = Nothing

        Catch ex As Exception
            hshCurRecord = Nothing
            hshRefRecord = Nothing
            FreeDbContext(adoRstRef, adoRefCmd, adoRefCon, lngTransLevel)
            ' While WriteStackTrace is clear, the error carries the stack trace as an XML comment
            ' after the [3015] code. The flag is then set, so later errors carry only the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3015]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3015]" & ex.Message)
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Entry point for the check step. p_strLevel "RM" or "TRN" picks the routine; any other value
    ''' runs no check and returns False. The result is the success flag left by that routine, which
    ''' for TRN is the outcome of the last row checked.
    ''' </summary>
    Public Function ImplCheck(ByVal p_strVirType As String, _
         ByVal p_lngIdBatch As Long, _
         ByVal p_strRptRejectFile As String, _
         ByVal p_strRptSuccessFile As String, _
         ByVal p_strLevel As String, _
         ByVal p_strXmlRejectFile As String) As Boolean

        Dim hwdRptRejectFile As StreamWriter = Nothing
        Dim hwdRptSuccessFile As StreamWriter = Nothing
        Dim hwdXmlRejectFile As StreamWriter = Nothing
        Dim blnSuccess As Boolean = False

        ImplCheck = False

        '---------------------------------------------------------------------------------------------'
        ' On ouvre les fichiers de rapport:                                    '
        '   * fichier des opérations valides                          '
        '   * fichier des opérations rejetées                         '
        '   * fichier xml des opérations rejetées                     '
        '---------------------------------------------------------------------------------------------'


        Try
            ' Report files exist only when Gen_Rpt is set; otherwise the writers passed down
            ' remain Nothing. The reject XML file gets no <root> here because its opening element,
            ' with the batch attributes, is written by the check routine.
            If Gen_Rpt Then
                hwdRptRejectFile = File.CreateText(p_strRptRejectFile)
                hwdRptSuccessFile = File.CreateText(p_strRptSuccessFile)
                hwdXmlRejectFile = File.CreateText(p_strXmlRejectFile)

                hwdRptRejectFile.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>" & "<root>")
                hwdRptSuccessFile.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>" & "<root>")
                hwdXmlRejectFile.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
            End If

            ' m_IsCheckRmLevel records the chosen level in the instance before the check runs.
            If String.Compare(p_strLevel, "RM") = 0 Then
                m_IsCheckRmLevel = True
                m_CheckRM(p_strVirType, p_lngIdBatch, hwdRptRejectFile, hwdRptSuccessFile, blnSuccess, hwdXmlRejectFile)
            ElseIf String.Compare(p_strLevel, "TRN") = 0 Then
                m_IsCheckRmLevel = False
                m_CheckTRN(p_strVirType, p_lngIdBatch, hwdRptRejectFile, hwdRptSuccessFile, blnSuccess, hwdXmlRejectFile)
            End If

            If Gen_Rpt Then
                ' Each file gets its closing </root> here, matching the opening elements.
                hwdRptRejectFile.WriteLine("</root>")
                hwdRptSuccessFile.WriteLine("</root>")
                hwdXmlRejectFile.WriteLine("</root>")

                hwdRptRejectFile.Close()
                hwdRptRejectFile.Dispose()
                hwdRptRejectFile = Nothing
                hwdRptSuccessFile.Close()
                hwdRptSuccessFile.Dispose()
                hwdRptSuccessFile = Nothing
                hwdXmlRejectFile.Close()
                hwdXmlRejectFile.Dispose()
                hwdXmlRejectFile = Nothing
            End If

            ImplCheck = blnSuccess

        Catch ex As Exception
            ' On error, each writer that was opened is closed, so a failure after only some files
            ' were created still releases them; the [3000] code identifies this entry point.
            If (hwdRptRejectFile IsNot Nothing) Then
                hwdRptRejectFile.Close()
                hwdRptRejectFile.Dispose()
                hwdRptRejectFile = Nothing
            End If
            If (hwdRptSuccessFile IsNot Nothing) Then
                hwdRptSuccessFile.Close()
                hwdRptSuccessFile.Dispose()
                hwdRptSuccessFile = Nothing
            End If
            If (hwdXmlRejectFile IsNot Nothing) Then
                hwdXmlRejectFile.Close()
                hwdXmlRejectFile.Dispose()
                hwdXmlRejectFile = Nothing
            End If
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3000]" & ex.Message)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns the number of &lt;payment&gt; elements in the XML reject file, taken as the count of
    ''' rejected transactions; the result stays 0 if an error is raised.
    ''' </summary>
    Public Function ImplCheckErr(ByVal p_strXmlRejectFile As String) As Integer
        Dim nbTransactionsRejetees As Integer = 0

        ImplCheckErr = 0

        Dim objXml As SERVEROBRLib.FastXmlFileClass = Nothing

        Try
            'Ouvre le fichier avec le navigateur XML
            objXml = New SERVEROBRLib.FastXmlFileClass

            objXml.SetDoc(p_strXmlRejectFile)

            nbTransactionsRejetees = objXml.GetNumberofXMLTag("payment")

            objXml.CloseDoc()

            ImplCheckErr = nbTransactionsRejetees

        Catch ex As Exception
            If objXml IsNot Nothing Then
                Try
                    ' The document is closed on error too, ignoring any failure of the close
                    ' itself so the original error is the one reported.
                    objXml.CloseDoc()
                Catch
                End Try
            End If
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3041]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3041] " & ex.Message)
            End If
        End Try
    End Function

#End Region

End Class
