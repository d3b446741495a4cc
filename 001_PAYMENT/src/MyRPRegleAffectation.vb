''' <summary>
''' Holds one payment assignment rule read from the RP_SCHEMA_REGLE_AFF table and exposes it through
''' public fields. LoadFromDatabase runs one query on the caller's open ADODB connection, keyed by
''' assignment and rule identifiers. It then fills only the fields that the rule type uses, and the
''' rest keep whatever they held before. Payer, bank and account are read for rule types 1 to 6 and
''' 8, while types 7 and 9 read nothing beyond the two type codes. Any failure is rethrown through
''' RaiseComException as an ApplicationException that carries only the original message.
''' </summary>
Public Class MyRPRegleAffectation


	Public m_VirType As Integer
	Public m_RegleType As Integer
	Public m_Payeur As String
	Public m_BanqueAff As String
	Public m_CpteAff As String
	Public m_IDCat As Integer
	Public m_ISODevise As String
	''' <summary>
	''' Comparison symbol decoded from CMP_OP: 1 gives "=", 2 gives "&gt;&lt;" with bounds in
	''' m_ComF1 and m_ComF2, 3 gives "&gt;" and 4 gives "&lt;". Any other code leaves the previous
	''' value in place.
	''' </summary>
	Public m_CmpOp As String
	Public m_ComF1 As Double
	Public m_ComF2 As Double
	Public m_TypeId As Integer
	Public m_CodeID As String
	Public m_ISOCountry As String

	''' <summary>
	''' Turns an error message into an ApplicationException, so a call to it never returns to the
	''' caller.
	''' </summary>
	Public Sub RaiseComException(ByVal p_strErrDesc As String)
		Throw New ApplicationException(p_strErrDesc)
	End Sub

       ''' <summary>
       ''' Returns True whenever the query completes, whether or not a row matched, and signals
       ''' errors only by exception. The parameters are declared ByRef, but none of them is
       ''' reassigned here.
       ''' </summary>
       Public Function LoadFromDatabase(ByRef p_objConn As ADODB.Connection, ByRef p_iVirType As Integer, ByRef p_iIDREG As Integer, ByRef p_iRegType As Integer, ByRef p_iIDAFF As Integer) As Boolean

           Dim l_objRS As ADODB.Recordset = Nothing
           Dim l_objCmd As ADODB.Command
           l_objCmd = New ADODB.Command
           Dim l_strSQL As String

           ' The type codes are stored before the query, so they are set even when no row matches
           ' or the query fails.
           m_RegleType = p_iRegType
           m_VirType = p_iVirType

           Try
               l_objCmd.ActiveConnection = p_objConn
               ' The numeric IDs are joined directly into the SQL text, and only the first
               ' returned row is read.
               l_strSQL = "select PAYEUR,BANQUE,CPTE,IDNUM,IDSTR,CMP_OP,CMP_F1,CMP_F2,PAYS,TYPE_IDENT from RP_SCHEMA_REGLE_AFF where IDAFF=" & p_iIDAFF & " and IDREG=" & p_iIDREG

               l_objCmd.CommandText = l_strSQL
               l_objRS = l_objCmd.Execute()

               ' With no matching row, every field except the two type codes keeps its prior
               ' value.
               If Not l_objRS.EOF Then
                   'Lecture pour tous types de règle
                   If m_RegleType = 1 Or m_RegleType = 2 Or m_RegleType = 3 Or m_RegleType = 4 Or m_RegleType = 5 Or m_RegleType = 6 Or m_RegleType = 8 Then
                       m_Payeur = CStr(l_objRS.Fields("PAYEUR").Value).Trim
                   End If

                   If m_RegleType = 1 Then
                       m_IDCat = l_objRS.Fields("IDNUM").Value
                   ElseIf m_RegleType = 2 Then
                       m_ISODevise = CStr(l_objRS.Fields("IDSTR").Value).Trim
                   ElseIf m_RegleType = 3 Then
                       ' Rule types 3 and 6 decode CMP_OP the same way, and only code 2 also reads
                       ' the upper bound from CMP_F2.
                       If CInt(l_objRS.Fields("CMP_OP").Value) = 1 Then
                           m_CmpOp = "="
                           m_ComF1 = l_objRS.Fields("CMP_F1").Value
                       ElseIf CInt(l_objRS.Fields("CMP_OP").Value) = 2 Then
                           m_CmpOp = "><"
                           m_ComF1 = l_objRS.Fields("CMP_F1").Value
                           m_ComF2 = l_objRS.Fields("CMP_F2").Value
                       ElseIf CInt(l_objRS.Fields("CMP_OP").Value) = 3 Then
                           m_CmpOp = ">"
                           m_ComF1 = l_objRS.Fields("CMP_F1").Value
                       ElseIf CInt(l_objRS.Fields("CMP_OP").Value) = 4 Then
                           m_CmpOp = "<"
                           m_ComF1 = l_objRS.Fields("CMP_F1").Value
                       End If
                   ElseIf m_RegleType = 4 Then
                   ElseIf m_RegleType = 5 Then
                       m_TypeId = l_objRS.Fields("TYPE_IDENT").Value
                       ' With TYPE_IDENT 1 the code is IDSTR followed by PAYS, both trimmed, so
                       ' "ABC " and "FR" give "ABCFR". Other identifier types use IDSTR alone.
                       If m_TypeId = 1 Then
                           m_CodeID = CStr(l_objRS.Fields("IDSTR").Value).Trim + CStr(l_objRS.Fields("PAYS").Value).Trim
                       Else
                           m_CodeID = CStr(l_objRS.Fields("IDSTR").Value).Trim
                       End If
                   ElseIf m_RegleType = 6 Then
                       If CInt(l_objRS.Fields("CMP_OP").Value) = 1 Then
                           m_CmpOp = "="
                           m_ComF1 = l_objRS.Fields("CMP_F1").Value
                       ElseIf CInt(l_objRS.Fields("CMP_OP").Value) = 2 Then
                           m_CmpOp = "><"
                           m_ComF1 = l_objRS.Fields("CMP_F1").Value
                           m_ComF2 = l_objRS.Fields("CMP_F2").Value
                       ElseIf CInt(l_objRS.Fields("CMP_OP").Value) = 3 Then
                           m_CmpOp = ">"
                           m_ComF1 = l_objRS.Fields("CMP_F1").Value
                       ElseIf CInt(l_objRS.Fields("CMP_OP").Value) = 4 Then
                           m_CmpOp = "<"
                           m_ComF1 = l_objRS.Fields("CMP_F1").Value
                       End If
                   ElseIf m_RegleType = 7 Then
                   ElseIf m_RegleType = 8 Then
                       ' Rule type 8 pairs a currency code taken from IDSTR with a country code
                       ' taken from PAYS.
                       m_ISODevise = CStr(l_objRS.Fields("IDSTR").Value).Trim
                       m_ISOCountry = CStr(l_objRS.Fields("PAYS").Value).Trim
                   ElseIf m_RegleType = 9 Then
                   End If
                   If m_RegleType = 1 Or m_RegleType = 2 Or m_RegleType = 3 Or m_RegleType = 4 Or m_RegleType = 5 Or m_RegleType = 6 Or m_RegleType = 8 Then
                       m_BanqueAff = CStr(l_objRS.Fields("BANQUE").Value).Trim
                       m_CpteAff = CStr(l_objRS.Fields("CPTE").Value).Trim
                   End If
               End If
               ' This close runs only on the success path. The Catch block closes the recordset
               ' itself if it is still open.
               l_objRS.Close()

               If Not l_objCmd Is Nothing Then
                   l_objCmd = Nothing
               End If
               If Not l_objRS Is Nothing Then
                   l_objRS = Nothing
               End If
           Catch Exception As Exception
               If Not l_objCmd Is Nothing Then
                   l_objCmd = Nothing
               End If
               If Not l_objRS Is Nothing Then
                   ' State is checked because the failure may occur before Execute returns a
                   ' recordset or after it has already been closed.
                   If l_objRS.State = ADODB.ObjectStateEnum.adStateOpen Then l_objRS.Close()
                   l_objRS = Nothing
               End If
               ' Only the message survives; the original exception type and stack trace are not
               ' passed on.
               RaiseComException(Exception.Message)
           End Try
           Return True
       End Function

End Class
