' Validates the staged transfer rows of one import batch, remittance by remittance, and writes XML
' success and reject reports. It commits database work per row, per remittance or for the whole
' batch. m_CheckRM drives the process: it reads batch and entity options, stores the control
' switches in shared fields, then loops over VIR_TMP rows sorted by remittance id and passes each
' row through a chain of profile, consistency, unit-remittance and type-specific controls. The two
' unit-remittance tests are stages of that chain, and every stage reports its outcome only through
' the ByRef success flag, which the loop resets to False before each stage. Errors are raised
' through RaiseComException with a numeric prefix, and the shared WriteStackTrace flag means only
' the first report carries a stack trace.
Imports System
Imports System.Runtime.InteropServices
Imports ADODB
Imports System.IO
Imports System.Collections
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class ImplIMP
    Inherits BASE

#Region "Membres privés de la classe ImplIMP"

#End Region ' Membres privés de la classe ImplIMP

    ''' <summary>
    ''' Applies the unit-remittance rule for vcom: when the profile key Vcunitremittance reads
    ''' exactly YES, a remittance may hold only one transaction. Example: with YES and NUMTRN 3, an
    ''' IDS_CRTLRM_XXUNIT_ERR reject is written for row p_i and p_blnSuccess keeps the False the
    ''' caller set, so the row is rejected. With NUMTRN 1, or any other profile value, the flag is
    ''' set to True. p_lngIdRemise is not read here.
    ''' </summary>
    Private Sub m_TestUnitVcom(ByVal p_lngIdRemise As Long, ByRef p_blnSuccess As Boolean, ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long, ByRef p_objRs As Recordset)
        Try
            Dim sTest As String
            ' NO is passed as the default value to GetValueProfilEx, and any result other than YES
            ' lets the row through.
            sTest = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vcunitremittance", "NO")
            ' String.Compare is case-sensitive here, so yes or Yes does not turn the rule on.
            If String.Compare(sTest, "YES") = 0 Then
                ' p_lngNumTrs is the row count of the whole remittance, not a position, so each
                ' row of a multi-row remittance gets its own reject.
                If p_lngNumTrs > 1 Then
                    m_GenXmlRptRejet(p_i, p_objRs, "IDS_CRTLRM_XXUNIT_ERR", "", p_hwdRptRejectFile, "vcom")
                Else
                    p_blnSuccess = True
                End If
            Else
                p_blnSuccess = True
            End If
        Catch ex As Exception
            ' WriteStackTrace is shared state: only the first error raised while it is False
            ' includes the stack trace inside an XML comment, and later errors include the message
            ' only.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3030]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3030]" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same unit-remittance rule as m_TestUnitVcom, driven by the profile key Chqunitremittance and
    ''' reporting the reject under chq.
    ''' </summary>
    Private Sub m_TestUnitChq(ByVal p_lngIdRemise As Long, ByRef p_blnSuccess As Boolean, ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long, ByRef p_objRs As Recordset)
        Try
            Dim sTest As String
            sTest = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Chqunitremittance", "NO")
            If String.Compare(sTest, "YES") = 0 Then
                If p_lngNumTrs > 1 Then
                    m_GenXmlRptRejet(p_i, p_objRs, "IDS_CRTLRM_XXUNIT_ERR", "", p_hwdRptRejectFile, "chq")
                Else
                    p_blnSuccess = True
                End If
            Else
                p_blnSuccess = True
            End If
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3030]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3030]" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Validates every VIR_TMP row of batch p_lngIdBatch for the transfer type p_strVirType and
    ''' writes the XML reports, with p_blnSuccess carrying each stage's result. MODREJRM sets the
    ''' transaction scope: 0 wraps each row, 1 wraps each remittance, 2 wraps the whole batch. A
    ''' rejected row goes to m_CheckRmErr. A False result continues the loop with the next row, and
    ''' a True result closes the open report groups and ends the loop.
    ''' </summary>
    Private Sub m_CheckRM(ByVal p_strVirType As String, ByVal p_lngIdBatch As Long, ByRef p_hwdRptRejectFile As StreamWriter, ByRef p_hwdRptSuccessFile As StreamWriter, ByRef p_blnSuccess As Boolean, ByRef p_hwdXmlRejectFile As StreamWriter)
        Dim lngIdRemise As Long
        Dim objConnection As Connection = New Connection
        Dim objCommand As Command = New ADODB.Command
        Dim objRs As Recordset = Nothing
        Dim blnIsOpen As Boolean = False
        ' iIndex is the 1-based row position passed to every control and report call, and it also
        ' tells the loop whether a previous remittance group is still open.
        Dim iIndex As Integer = 1
        Dim sModRejRm As Int16
        ' SetDataToHash fills both hashtables row by row, and they are shared with the m_CtrlII_
        ' controls for the whole loop; HashMonaie also goes to m_CheckRmErr. They are cleared only
        ' after the loop ends.
        Dim HashMonaie As Hashtable = New Hashtable(200)
        Dim HashMonaieObj As Hashtable = New Hashtable(200)
        Dim sbRM As StringBuilder = New StringBuilder("", 4096)
        Dim lngNumTrs As Long
        ' Holds the remittance id of the previous row; 0 means no row has been seen yet, and the
        ' mode 1 commit test depends on that.
        Dim lngOldIdRemise As Long
        Dim strNomPrenomOrdre As String = ""
        ' Records that the current remittance's opening tags were written, so the exception path
        ' knows whether it must open a group itself.
        Dim boolFlagRemise As Boolean
        ' Receives the nesting level from the most recent BeginTrans and is passed to
        ' FreeDbContext on failure.
        Dim i As Integer = 0
        ' Single quotes are doubled so the entity name can sit inside the quoted SQL literals
        ' built below.
        Dim strVpName As String = Replace(Entity_Name, "'", "''")

        Try
            Call InitCommand(objCommand, True)
            objConnection.CursorLocation = CursorLocationEnum.adUseClient
            ' For Dsn_FiType 1 the isolation level is set before Open, so the reads that follow
            ' see uncommitted rows.
            If Dsn_FiType = 1 Then objConnection.IsolationLevel = IsolationLevelEnum.adXactReadUncommitted
            objConnection.Open(Dsn_Fi)
            Call InitConnection(objConnection)
            objCommand.ActiveConnection = objConnection

            ' Batch header: its origin and description become attributes of the root element of
            ' the XML reject file. Nothing is written if the batch row is missing or Gen_Rpt is
            ' off, and this method never writes the closing root tag.
            objCommand.CommandText = "SELECT APP_ORI,APP_DESC FROM PAYBATCH WHERE IDBATCH = " & p_lngIdBatch
            objRs = objCommand.Execute

            If Not objRs.EOF Then
                If Gen_Rpt Then
                    p_hwdXmlRejectFile.WriteLine("<root origin_application=""" _
                    & objRs.Fields("APP_ORI").Value.ToString _
                    & """ description=""" & objRs.Fields("APP_DESC").Value.ToString & """>")
                End If
            End If
            objRs.Close()
            objRs = Nothing

            ' MODREJRM decides the commit scope used in the loop, and an entity without an
            ' OPT_IMPORT1 row gets 0, one transaction per row.
            objCommand.CommandText = "SELECT MODREJRM FROM OPT_IMPORT1 WHERE VPNAME = '" & strVpName & "'"
            objRs = objCommand.Execute

            If Not objRs.EOF Then
                ' Only 0, 1 and 2 get special handling in the loop; any other value makes the loop
                ' open no transaction itself.
                sModRejRm = CType(objRs.Fields("MODREJRM").Value, Int16)
            Else
                sModRejRm = 0
            End If
            objRs.Close()
            objRs = Nothing

            ' Chargement de la valeur du Controle du BIC (depuis la Table CTRLKEY)
            ' =========================================================================================================
            objCommand.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=3 AND VPNAME = '" & strVpName & "'"
            objRs = objCommand.Execute
            ' A missing CTRLKEY row and a False STATUS both turn the control off; the 1 or 0 is
            ' kept in the field m_iBicCtrl for the controls called later.
            If Not objRs.EOF Then
                If CType(objRs.Fields("STATUS").Value, Boolean) = True Then
                    m_iBicCtrl = 1
                Else
                    m_iBicCtrl = 0
                End If
            Else
                m_iBicCtrl = 0 ' Pas de CTRL Necessaire
            End If
            objRs.Close()
            objRs = Nothing
            ' ----------------------------- FIN -------------------------------------------------------------------------

            ' Chargement de la valeur du Controle de la Presence du couple (BIC,Iban) 
            ' ou du couple (CodeClearing, Iban) dans la base de données (Table SWIFTADR)
            ' =========================================================================================================
            objCommand.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=4 AND VPNAME = '" & strVpName & "'"
            objRs = objCommand.Execute
            ' Same 1/0 mapping as key 3, stored in the field m_iCtrlCombiBicIban.
            If Not objRs.EOF Then
                If CType(objRs.Fields("STATUS").Value, Boolean) = True Then
                    m_iCtrlCombiBicIban = 1
                Else
                    m_iCtrlCombiBicIban = 0
                End If
            Else
                m_iCtrlCombiBicIban = 0 ' Pas de CTRL Necessaire
            End If
            objRs.Close()
            objRs = Nothing
            ' ----------------------- FIN --------------------------------------------------------------------------

            ' Chargement du controle de la presence de l'IdBank du Compte du Bénéficiare dans la Base de Données 
            ' (Pas Besoin de La contrôler s'elle existe deja dans le fichier d'import)
            ' =========================================================================================================
            objCommand.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=5 AND VPNAME = '" & strVpName & "'"
            objRs = objCommand.Execute
            ' Same 1/0 mapping, stored in the field m_iCtrlIdBankCpteBenef.
            If Not objRs.EOF Then
                If CType(objRs.Fields("STATUS").Value, Boolean) = True Then
                    m_iCtrlIdBankCpteBenef = 1
                Else
                    m_iCtrlIdBankCpteBenef = 0
                End If
            Else
                m_iCtrlIdBankCpteBenef = 0 ' Pas de CTRL Necessaire
            End If
            objRs.Close()
            objRs = Nothing
            ' ----------------------- FIN --------------------------------------------------------------------------

            Dim lockTaken As Boolean = g_Semaphore.WaitOne(TIMEOUT, False)

            ' The work below runs whether or not the semaphore was acquired within TIMEOUT.
            ' lockTaken makes sure Release is called only after a wait that succeeded, on both the
            ' normal and the exception path.
            Try
                ' The success report opens with a marker for the batch-level commit modes 1 and 2;
                ' mode 0 writes no marker.
                If sModRejRm = 1 Then
                    If Gen_Rpt Then
                        p_hwdRptSuccessFile.WriteLine("<modermglobal/>")
                    End If
                End If

                If sModRejRm = 2 Then
                    If Gen_Rpt Then
                        p_hwdRptSuccessFile.WriteLine("<modefileglobal/>")
                    End If
                End If

                ' Ajout du jeux de colonne 
                Call m_GetCol("//db/" & p_strVirType.ToString & "/general", sbRM)
                ' m_GetCol is called once per section path of the type, and each call adds to
                ' sbRM. sbRM is then placed in the SELECT below, so the call order fixes the order
                ' of the extra columns.
                Call m_GetCol("//db/" & p_strVirType.ToString & "/parties", sbRM)
                Call m_GetCol("//db/" & p_strVirType.ToString & "/transfer", sbRM)
                Call m_GetCol("//db/" & p_strVirType.ToString & "/payment_advice", sbRM)
                Call m_GetCol("//db/" & p_strVirType.ToString & "/instructions", sbRM)
                Call m_GetCol("//db/" & p_strVirType.ToString & "/declaration", sbRM)
                Call m_GetCol("//db/" & p_strVirType.ToString & "/financing", sbRM)
                Call m_GetCol("//db/" & p_strVirType.ToString & "/unpaid", sbRM)

                ' IDTRSOP is added for every type except op.
                If String.Compare(p_strVirType.ToString(), "op") <> 0 Then
                    sbRM.Append(",VIR_TMP.IDTRSOP")
                End If

                ' The derived table RM counts the rows of each remittance in this batch and
                ' entity, so each row carries NUMTRN, the size of its remittance; for example,
                ' remittance 10 with three staged rows gives NUMTRN 3 on all three. ORDER BY
                ' IDREMISE keeps a remittance's rows together, which the change test on
                ' lngOldIdRemise needs in order to open one report group, and in mode 1 one
                ' transaction, per remittance.
                objCommand.CommandText = "SELECT RM.IDREMISE,RM.NUMTRN,RM.LIB_REMISE,VIR_TMP.IDTRSVIR,VIR_TMP.IDBATCH," & sbRM.ToString() & " from VIR_TMP, " _
                    & "(SELECT REMISE.IDREMISE,count(*) AS NUMTRN,REMISE.LIB_REMISE FROM VIR_TMP,REMISE " _
                    & "WHERE REMISE.IDREMISE = VIR_TMP.IDREMISE " _
                    & "AND VIR_TMP.VPNAME = '" & strVpName & "' " _
                    & "AND VIR_TMP.IDBATCH = " & p_lngIdBatch _
                    & " GROUP BY REMISE.IDREMISE,REMISE.LIB_REMISE) RM " _
                    & "WHERE VIR_TMP.VPNAME = '" & strVpName & "' " _
                    & "AND VIR_TMP.IDBATCH = " & p_lngIdBatch.ToString() & " " _
                    & "AND VIR_TMP.IDREMISE = RM.IDREMISE " _
                    & "ORDER BY RM.IDREMISE"

                objRs = objCommand.Execute
                ' In mode 2 a single transaction is opened before the first row and covers the
                ' whole batch.
                If sModRejRm = 2 Then
                    i = objConnection.BeginTrans() ' started transaction 
                End If
                iIndex = 1
                lngOldIdRemise = 0
                boolFlagRemise = False
                ' Each pass handles one row. It detects a remittance change, manages the
                ' transaction and runs the control chain, then either reports success and moves on
                ' or hands the row to m_CheckRmErr.
                While Not objRs.EOF ' Boucle sur les remises
                    Try
                        Call SetDataToHash(HashMonaie, HashMonaieObj, objRs, iIndex)
                        lngNumTrs = CType(objRs.Fields("NUMTRN").Value, Long)
                        lngIdRemise = CType(objRs.Fields("IDREMISE").Value, Long)
                        ' On a new remittance id, the previous group's closing tags are written
                        ' unless this is the first row. Then a new rejrm/sucrm pair opens with the
                        ' id, the XML-escaped label and the row count.
                        If lngOldIdRemise <> lngIdRemise Then
                            If iIndex > 1 Then
                                If Gen_Rpt Then
                                    p_hwdRptRejectFile.WriteLine("</rejrm>")
                                    p_hwdRptSuccessFile.WriteLine("</sucrm>")
                                End If
                                boolFlagRemise = False
                            End If
                            If Gen_Rpt Then
                                p_hwdRptRejectFile.WriteLine("<rejrm i=""" & lngIdRemise.ToString _
                                & """ r=""" & System.Security.SecurityElement.Escape(objRs.Fields("LIB_REMISE").Value.ToString) _
                                & """ n=""" & objRs.Fields("NUMTRN").Value.ToString & """>")
                                p_hwdRptSuccessFile.WriteLine("<sucrm i=""" & lngIdRemise.ToString _
                                & """ r=""" & System.Security.SecurityElement.Escape(objRs.Fields("LIB_REMISE").Value.ToString) _
                                & """ n=""" & objRs.Fields("NUMTRN").Value.ToString & """>")
                            End If
                            boolFlagRemise = True
                        End If

                        ' In mode 1 the previous remittance is committed when the id changes, but
                        ' only if its last row passed (p_blnSuccess still holds that row's result
                        ' at this point) and a previous remittance exists; then a new transaction
                        ' is opened. Example: for ids 10, 10, 11, row 1 opens a transaction, and
                        ' row 3 commits remittance 10 if row 2 passed, then opens a transaction
                        ' for 11.
                        If sModRejRm = 1 Then
                            If p_blnSuccess = True Then
                                If lngOldIdRemise <> lngIdRemise AndAlso lngOldIdRemise <> 0 Then
                                    objConnection.CommitTrans()
                                End If
                            End If
                            If lngOldIdRemise <> lngIdRemise Then
                                ' demarrer une transaction
                                i = objConnection.BeginTrans()
                                lngOldIdRemise = lngIdRemise
                            End If
                        End If

                        ' Mode 0 opens a transaction for each row, and it is committed below only
                        ' when the row passes.
                        If sModRejRm = 0 Then
                            i = objConnection.BeginTrans() ' démarrer une transaction
                        End If

                        ' In the control chain, each stage starts with the flag False and the next
                        ' stage runs only if it came back True. A stage that never sets the flag,
                        ' or a type with no matching branch such as op, therefore counts as a
                        ' reject.
                        p_blnSuccess = False
                        Call m_SameProfil(objCommand, objRs, p_strVirType, p_blnSuccess, lngNumTrs, lngIdRemise, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile)
                        If p_blnSuccess Then
                            p_blnSuccess = False
                            ' The type-specific consistency check reads the current row of the
                            ' same recordset.
                            If String.Compare(p_strVirType, "vts") = 0 Then
                                Call m_SameInfoVts(objCommand, objRs, p_blnSuccess, lngIdRemise, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs)
                            ElseIf String.Compare(p_strVirType, "vdom") = 0 Then
                                Call m_SameInfoVdom(objCommand, objRs, p_blnSuccess, lngIdRemise, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs)
                            ElseIf String.Compare(p_strVirType, "vint") = 0 Then
                                Call m_SameInfoVint(objCommand, objRs, p_blnSuccess, lngIdRemise, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs)
                            ElseIf String.Compare(p_strVirType, "vcom") = 0 Then
                                Call m_SameInfoVcom(objCommand, objRs, p_blnSuccess, lngIdRemise, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs)
                            ElseIf String.Compare(p_strVirType, "chq") = 0 Then
                                Call m_SameInfoChq(objCommand, objRs, p_blnSuccess, lngIdRemise, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs)
                            ElseIf String.Compare(p_strVirType, "prelev") = 0 Then
                                Call m_SameInfoPrelev(objCommand, objRs, p_blnSuccess, lngIdRemise, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs)
                            End If

                            If p_blnSuccess Then
                                p_blnSuccess = False
                                If String.Compare(p_strVirType, "vts") = 0 Then
                                    Call m_TestUnitVts(objCommand, lngIdRemise, p_blnSuccess, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs, objRs)
                                ElseIf String.Compare(p_strVirType, "vdom") = 0 Then
                                    Call m_TestUnitVdom(objCommand, lngIdRemise, p_blnSuccess, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs, objRs)
                                ElseIf String.Compare(p_strVirType, "vint") = 0 Then
                                    Call m_TestUnitVint(objCommand, lngIdRemise, p_blnSuccess, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs, objRs)
                                ElseIf String.Compare(p_strVirType, "vcom") = 0 Then
                                    Call m_TestUnitVcom(lngIdRemise, p_blnSuccess, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs, objRs)
                                ElseIf String.Compare(p_strVirType, "chq") = 0 Then
                                    Call m_TestUnitChq(lngIdRemise, p_blnSuccess, strNomPrenomOrdre, iIndex, p_hwdRptRejectFile, lngNumTrs, objRs)
                                ElseIf String.Compare(p_strVirType, "prelev") = 0 Then
                                    ' prelev has no unit-remittance rule, so that stage passes
                                    ' automatically.
                                    p_blnSuccess = True
                                End If

                                If p_blnSuccess Then
                                    p_blnSuccess = False
                                    ' The m_CtrlII_ controls receive both hashtables and the batch
                                    ' id; the vts variant is the only one called without the
                                    ' success report writer.
                                    If String.Compare(p_strVirType, "vts") = 0 Then
                                        Call m_CtrlII_vts(HashMonaieObj, HashMonaie, objCommand, p_blnSuccess, p_hwdRptRejectFile, iIndex, p_lngIdBatch)
                                    ElseIf String.Compare(p_strVirType, "vdom") = 0 Then
                                        Call m_CtrlII_vdom(HashMonaieObj, HashMonaie, objCommand, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, iIndex, p_lngIdBatch)
                                    ElseIf String.Compare(p_strVirType, "vint") = 0 Then
                                        Call m_CtrlII_vint(HashMonaieObj, HashMonaie, objCommand, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, iIndex, p_lngIdBatch)
                                    ElseIf String.Compare(p_strVirType, "vcom") = 0 Then
                                        Call m_CtrlII_vcom(HashMonaieObj, HashMonaie, objCommand, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, iIndex, p_lngIdBatch)
                                    ElseIf String.Compare(p_strVirType, "chq") = 0 Then
                                        Call m_CtrlII_chq(HashMonaieObj, HashMonaie, objCommand, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, iIndex, p_lngIdBatch)
                                    ElseIf String.Compare(p_strVirType, "prelev") = 0 Then
                                        Call m_CtrlII_prelev(HashMonaieObj, HashMonaie, objCommand, p_blnSuccess, p_hwdRptRejectFile, p_hwdRptSuccessFile, iIndex, p_lngIdBatch)
                                    End If

                                    ' On success the row is reported inside a suc element
                                    ' (m_GenXmlRptSuccess is called even when Gen_Rpt is off), the
                                    ' row transaction is committed in mode 0, and the cursor is
                                    ' moved forward here before the jump to lblNext.
                                    If p_blnSuccess = True Then
                                        If Gen_Rpt Then
                                            p_hwdRptSuccessFile.WriteLine("<suc>")
                                        End If
                                        Call m_GenXmlRptSuccess(objRs, p_hwdRptSuccessFile, iIndex, p_strVirType)
                                        If Gen_Rpt Then
                                            p_hwdRptSuccessFile.WriteLine("</suc>")
                                        End If
                                        If sModRejRm = 0 Then
                                            objConnection.CommitTrans() ' commit changes
                                        End If
                                        lngOldIdRemise = lngIdRemise
                                        objRs.MoveNext()
                                        GoTo lblNext
                                    Else
                                        ' Reject from the type-specific control. lngOldIdRemise is
                                        ' updated first so the next row of the same remittance is
                                        ' not treated as a new one. The reject branches do not
                                        ' call MoveNext themselves; they pass objRs, the
                                        ' connection and blnIsOpen to m_CheckRmErr.
                                        lngOldIdRemise = lngIdRemise
                                        If Not m_CheckRmErr(sModRejRm, HashMonaie, objCommand, p_hwdXmlRejectFile, _
                                            p_lngIdBatch, iIndex, lngIdRemise, objConnection, objRs, blnIsOpen, p_strVirType) Then
                                            GoTo lblNext
                                        End If

                                        ' A True result ends processing. The open groups are
                                        ' closed here because Exit While skips lblNext, which
                                        ' otherwise closes them at end of data.
                                        If Gen_Rpt Then
                                            p_hwdRptRejectFile.WriteLine("</rejrm>")
                                            p_hwdRptSuccessFile.WriteLine("</sucrm>")
                                        End If
                                        Exit While
                                    End If
                                Else

                                    ' Reject from the unit-remittance stage, handled the same way
                                    ' as the reject above.
                                    lngOldIdRemise = lngIdRemise
                                    If Not m_CheckRmErr(sModRejRm, HashMonaie, objCommand, p_hwdXmlRejectFile, _
                                        p_lngIdBatch, iIndex, lngIdRemise, objConnection, objRs, blnIsOpen, p_strVirType) Then
                                        GoTo lblNext
                                    End If

                                    If Gen_Rpt Then
                                        p_hwdRptRejectFile.WriteLine("</rejrm>")
                                        p_hwdRptSuccessFile.WriteLine("</sucrm>")
                                    End If
                                    Exit While

                                End If

                            Else

                                ' Reject from the type-specific consistency stage.
                                lngOldIdRemise = lngIdRemise
                                If Not m_CheckRmErr(sModRejRm, HashMonaie, objCommand, p_hwdXmlRejectFile, _
                                    p_lngIdBatch, iIndex, lngIdRemise, objConnection, objRs, blnIsOpen, p_strVirType) Then
                                    GoTo lblNext
                                End If

                                If Gen_Rpt Then
                                    p_hwdRptRejectFile.WriteLine("</rejrm>")
                                    p_hwdRptSuccessFile.WriteLine("</sucrm>")
                                End If
                                Exit While
                            End If

                            ' début else par entête 
                        Else

                            ' Reject from m_SameProfil, the first stage of the chain.
                            lngOldIdRemise = lngIdRemise
                            If Not m_CheckRmErr(sModRejRm, HashMonaie, objCommand, p_hwdXmlRejectFile, _
                                p_lngIdBatch, iIndex, lngIdRemise, objConnection, objRs, blnIsOpen, p_strVirType) Then
                                GoTo lblNext
                            End If

                            If Gen_Rpt Then
                                p_hwdRptRejectFile.WriteLine("</rejrm>")
                                p_hwdRptSuccessFile.WriteLine("</sucrm>")
                            End If
                            Exit While
                        End If

                    Catch ex As Exception
                        ' Any exception in a row becomes an IDS_FIL_ERROR reject carrying the
                        ' message and is then treated like a failed control. If this remittance's
                        ' group tags were never written, bare rejrm/sucrm tags are opened so that
                        ' the closing tags written later stay balanced.
                        lngOldIdRemise = lngIdRemise
                        If Not boolFlagRemise Then
                            If Gen_Rpt Then
                                p_hwdRptRejectFile.WriteLine("<rejrm>")
                                p_hwdRptSuccessFile.WriteLine("<sucrm>")
                            End If
                        End If
                        m_GenXmlRptRejet(iIndex, objRs, "IDS_FIL_ERROR", ex.Message, p_hwdRptRejectFile, p_strVirType)
                        If Not m_CheckRmErr(sModRejRm, HashMonaie, objCommand, p_hwdXmlRejectFile, _
                        p_lngIdBatch, iIndex, lngIdRemise, objConnection, objRs, blnIsOpen, p_strVirType) Then

                            GoTo lblNext
                        End If
                        If Gen_Rpt Then
                            p_hwdRptRejectFile.WriteLine("</rejrm>")
                            p_hwdRptSuccessFile.WriteLine("</sucrm>")
                        End If
                        Exit While
                    End Try
lblNext:
                    ' At end of data the last group is closed, and iIndex then moves on to the
                    ' next row position.
                    If objRs.EOF Then
                        If Gen_Rpt Then
                            p_hwdRptRejectFile.WriteLine("</rejrm>")
                            p_hwdRptSuccessFile.WriteLine("</sucrm>")
                        End If
                    End If
                    iIndex += 1
                End While
                ' After the loop the hashtables are cleared and m_DeleteVirTmp is called for the
                ' batch.
                HashMonaie.Clear()
                HashMonaieObj.Clear()
                Call m_DeleteVirTmp(p_lngIdBatch, objCommand, "")
                ' Mode 2 commits the batch transaction only while blnIsOpen is still False;
                ' blnIsOpen starts False and is passed to every m_CheckRmErr call.
                If sModRejRm = 2 Then
                    If Not blnIsOpen Then objConnection.CommitTrans() ' commit changes
                End If
                ' Mode 1 commits the last remittance only if its final row passed; earlier
                ' remittances were committed at each id change.
                If sModRejRm = 1 Then
                    If p_blnSuccess = True Then
                        objConnection.CommitTrans() ' commit changes
                    End If
                End If
                If lockTaken Then g_Semaphore.Release()

            Catch ex As Exception
                ' The semaphore is released before the error is raised, and the error carries the
                ' plain message with no code prefix.
                If lockTaken Then g_Semaphore.Release()
                RaiseComException(ex.Message)
            End Try

            HashMonaie = Nothing
            HashMonaieObj = Nothing
            objRs = Nothing
            objCommand = Nothing
            ' A normal exit closes the connection here; the outer exception path uses
            ' FreeDbContext instead and passes it the last BeginTrans level.
            objConnection.Close()
            objConnection = Nothing

        Catch ex As Exception
            HashMonaie = Nothing
            HashMonaieObj = Nothing
            Call FreeDbContext(objRs, objCommand, objConnection, i)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The prefix [3018] marks this method's errors; the stack trace is included only
                ' if WriteStackTrace was not yet set.
                RaiseComException("[3018]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3018]" & ex.Message)
            End If
        End Try
    End Sub

End Class
