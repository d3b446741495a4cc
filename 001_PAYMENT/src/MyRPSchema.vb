''' <summary>
''' Loads one payment schema and its rules from the database through ADO, then runs those rules in
''' order. LoadFromDatabase reads the schema's transfer type, its label and its rule count. It sizes
''' m_Regles from that count and creates one MyRPRegle per rule row in RANK order, and each rule
''' loads itself. DoIt must come after a successful load, since it walks m_Regles up to m_iRegles.
''' It stops at the first rule that fails and copies that rule's m_strError.
''' </summary>
Public Class MyRPSchema
    ''' <summary>
    ''' Holds rules in RANK order; m_iRegles is the last valid index, so -1 means no rules.
    ''' </summary>
    Public m_Regles As MyRPRegle()
    Public m_iRegles As Integer
    '
    Public m_VirType As Integer
    Public m_SchemaLibelle As String
    '
    Public m_strError As String
    '
    Public Function DoIt(ByRef p_objConn As ADODB.Connection, ByVal p_iIDBATCH As Integer, ByVal p_strVPNAme As String) As Boolean
        Dim l_i As Integer
        '
        For l_i = 0 To m_iRegles
            ' Rules after a failing rule are not run.
            If m_Regles(l_i).DoIt(p_objConn, p_iIDBATCH, p_strVPNAme) = False Then
                m_strError = m_Regles(l_i).m_strError
                Return False
            End If
        Next
        '
        Return True
    End Function
    '
    Public Function LoadFromDatabase(ByRef p_objConn As ADODB.Connection,
                                     ByVal p_iIDSCH As Integer,
                                     ByVal p_Dns_Type As Int32) As Boolean
        Dim l_iCountRegles As Integer
        Dim l_objRs As ADODB.Recordset = Nothing
        Dim l_strSQL$ = vbNullString
        Dim l_objCmd As New ADODB.Command
        '
        Try
            l_objCmd.ActiveConnection = p_objConn
            '
            l_strSQL = "select RP_SCHEMA.VIR_TYPE,RP_SCHEMA.LIBELLE,count(RP_SCHEMA_REGLE.IDREG) as cnt"
            ' A schema with no rule rows still gives one row, because count(IDREG) ignores the
            ' nulls from the outer join and yields 0.
            l_strSQL = l_strSQL & " from RP_SCHEMA left outer join RP_SCHEMA_REGLE on RP_SCHEMA_REGLE.IDSCH=" & p_iIDSCH
            l_strSQL = l_strSQL & " where RP_SCHEMA.IDSCH=" & p_iIDSCH
            l_strSQL = l_strSQL & " group by RP_SCHEMA.VIR_TYPE,RP_SCHEMA.LIBELLE"
            l_objCmd.CommandText = l_strSQL
            '
            l_objRs = l_objCmd.Execute()
            ' No row means the schema was not found: type -1, empty label and no rules.
            If l_objRs.EOF Then
                l_iCountRegles = 0
                m_VirType = -1
                m_SchemaLibelle = ""
            Else
                l_iCountRegles = CInt(l_objRs("cnt").Value)
                m_VirType = CInt(l_objRs("VIR_TYPE").Value)
                m_SchemaLibelle = CStr(l_objRs("LIBELLE").Value)
            End If
            l_objRs.Close()
            l_objRs = Nothing
            '
            m_iRegles = -1
            If l_iCountRegles > 0 Then
                ' With cnt 3, m_iRegles becomes 2 and the array holds indexes 0 to 2.
                m_iRegles = l_iCountRegles - 1
                ReDim Preserve m_Regles(m_iRegles)
                Dim l_i As Integer
                Dim l_iIDREG As Integer
                Dim l_iRegType As Integer
                '
                l_i = 0
                '
                l_strSQL = "select IDREG,REG_TYPE from RP_SCHEMA_REGLE where IDSCH=" & p_iIDSCH & " order by RANK"
                l_objCmd.CommandText = l_strSQL
                l_objRs = l_objCmd.Execute()
                While l_objRs.EOF = False
                    l_iIDREG = CInt(l_objRs("IDREG").Value)
                    l_iRegType = CInt(l_objRs("REG_TYPE").Value)
                    m_Regles(l_i) = New MyRPRegle(p_Dns_Type)
                    ' Each rule receives the schema's m_VirType, which is why the header query
                    ' runs first.
                    If m_Regles(l_i).LoadFromDatabase(p_objConn, m_VirType, l_iIDREG, l_iRegType) = False Then
                        l_objRs.Close()
                        l_objRs = Nothing
                        Return False
                    End If
                    l_i = l_i + 1
                    l_objRs.MoveNext()
                End While
                l_objRs.Close()
                l_objRs = Nothing
            End If
            '
            If l_objCmd Is Nothing = False Then
                l_objCmd = Nothing
            End If
            '
            If (l_objRs Is Nothing = False) Then
                l_objRs = Nothing
            End If
        Catch ex As Exception
            If l_objCmd Is Nothing = False Then
                l_objCmd = Nothing
            End If
            '
            If (l_objRs Is Nothing = False) Then
                ' Closes the recordset only if it is still open when the exception occurs.
                If l_objRs.State = ADODB.ObjectStateEnum.adStateOpen Then
                    l_objRs.Close()
                End If
                l_objRs = Nothing
            End If
            ' Any exception returns False and sets m_strError to the exception message.
            m_strError = ex.Message
            Return False
        End Try
        '
        Return True
    End Function
End Class
