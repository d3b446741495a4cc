' Reads per-entity settings from GESTION_REGLE and looks up a mandate id in MDTMASTER, all through
' a caller-supplied ADODB Command. The two settings reads cache their result in
' m_IsAskedBenefModeGest and m_IsAskedBenefModeStrict, where 2 means not yet read, so the table is
' queried only while the field still holds 2. The mandate lookup adds its own IDICS parameter to
' the command and removes it afterwards, leaving the shared command as it found it. Errors in the
' settings reads go to RaiseComException with a numeric code, adding the stack trace only while
' WriteStackTrace is still False.
Imports System.Text
Imports COMMONPAY.ProcessMessage
Imports ADODB
Imports System.Math
Imports Sage.Eb.Sync.Data

Partial Public Class ImplIMP
    Inherits BASE

#Region "Members"
#End Region


#Region "Function m_GetGestRule(ByRef p_oCmd As Command) As Integer"

    ''' <summary>
    ''' Function m_GetGestRule() To get the value of VALIDTIERS from the table GESTION_REGLE
    ''' </summary>
    Private Function m_GetGestRule(ByRef p_oCmd As Command) As Integer

        Dim rsTmp As Recordset = Nothing
        Dim p_sbSqlQuery As New StringBuilder("", 512)
        ' Returned when no GESTION_REGLE row matches this entity, and also cached as 1 in that
        ' case.
        Dim iBenefMode As Integer = 1

        Try
            ' Any value other than 2 is treated as already read and returned as is; for example, a
            ' first call that reads VALIDTIERS = 0 caches 0, and later calls return 0 without
            ' querying.
            If m_IsAskedBenefModeGest = 2 Then
                p_sbSqlQuery.Append("select VALIDTIERS from GESTION_REGLE where VPNAME='")
                ' Single quotes in the entity name are doubled so the name stays inside the SQL
                ' string literal.
                p_sbSqlQuery.Append(Replace(Me.Entity_Name, "'", "''"))
                p_sbSqlQuery.Append("'")
                p_oCmd.CommandText = p_sbSqlQuery.ToString()
                rsTmp = p_oCmd.Execute
                If Not rsTmp.EOF Then
                    m_IsAskedBenefModeGest = CType(rsTmp.Fields("VALIDTIERS").Value, Integer)
                    iBenefMode = CType(rsTmp.Fields("VALIDTIERS").Value, Integer)
                Else
                    ' Caching 1 here stops later calls from querying again for a missing row.
                    m_IsAskedBenefModeGest = 1
                End If
            Else
                iBenefMode = m_IsAskedBenefModeGest
            End If

        Catch p_oExcept As Exception
            If Not Me.WriteStackTrace Then
                Me.WriteStackTrace = True
                RaiseComException("[14007]" & p_oExcept.Message & "<!--" & p_oExcept.StackTrace & "-->")
            Else
                RaiseComException("[14007]" & p_oExcept.Message)
            End If
        Finally
            p_sbSqlQuery = Nothing
            ' Runs whether the query succeeded or threw, so the recordset is released on both
            ' paths.
            FreeDbContext(rsTmp, Nothing, Nothing, 0)
        End Try

        Return iBenefMode

    End Function

#End Region

#Region "Function m_GetModeStrict(ByRef p_oCmd As Command) As Boolean"

    ''' <summary>
    ''' Function m_GetModeStrict() To get the value of MODSTRICT from the table GESTION_REGLE
    ''' If its value is 1 then MODSTRICT is active
    ''' Otherwise it's not active
    ''' </summary>
    Private Function m_GetModeStrict(ByRef p_oCmd As Command) As Boolean
        Dim rsTmp As Recordset = Nothing
        Dim p_sbSqlQuery As New StringBuilder("", 512)
        Dim isModeStrict As Boolean = False

        Try
            ' Same caching as m_GetGestRule: a cached 1 means strict, and a cached 0 or any other
            ' value except 2 means not strict.
            If m_IsAskedBenefModeStrict = 2 Then
                p_sbSqlQuery.Append("select MODSTRICT from GESTION_REGLE where VPNAME='")
                p_sbSqlQuery.Append(Replace(Me.Entity_Name, "'", "''"))
                p_sbSqlQuery.Append("'")
                p_oCmd.CommandText = p_sbSqlQuery.ToString()
                rsTmp = p_oCmd.Execute
                If Not rsTmp.EOF Then
                    m_IsAskedBenefModeStrict = CType(rsTmp.Fields("MODSTRICT").Value, Integer)
                    If CType(rsTmp.Fields("MODSTRICT").Value, Integer) = 1 Then
                        isModeStrict = True
                    End If
                Else
                    ' Caching 0 here makes later calls return False without querying.
                    m_IsAskedBenefModeStrict = 0
                End If
            ElseIf m_IsAskedBenefModeStrict = 1 Then
                isModeStrict = True
            End If

        Catch p_oExcept As Exception
            If Not Me.WriteStackTrace Then
                Me.WriteStackTrace = True
                RaiseComException("[14010]" & p_oExcept.Message & "<!--" & p_oExcept.StackTrace & "-->")
            Else
                RaiseComException("[14010]" & p_oExcept.Message)
            End If
        Finally
            p_sbSqlQuery = Nothing
            FreeDbContext(rsTmp, Nothing, Nothing, 0)
        End Try

        Return isModeStrict
    End Function

#End Region

#Region "Function m_GetMtecMdteId(ByRef p_oHashMandatValue As Hashtable, ByRef p_oCmd As Command) As String"

    Private Function m_GetMtecMdteId(ByRef p_oHashMandatValue As Hashtable, ByRef p_oCmd As Command) As String

        ' Stays "0" when no MDTMASTER row matches reference, entity and IDICS.
        Dim sIdentifiantMandat As String = "0"
        Dim sQuery As New StringBuilder("", 1024)
        Dim rsTmp As Recordset = Nothing


        '----- Query to get the id of Mandat ----------
        sQuery.Append("Select MDTMASTER.IDMANDAT from MDTMASTER ")

        sQuery.Append(" where MDTMASTER.REFERENCE = N'")
        If (String.IsNullOrEmpty(p_oHashMandatValue.Item("KEY/REFERENCE").ToString())) Then
            sQuery.Append("$$IT IS A NEW MANDATE$$")
        Else
            sQuery.Append(p_oHashMandatValue.Item("KEY/REFERENCE").ToString.Replace("'", "''").Trim())
        End If
        sQuery.Append("' and MDTMASTER.VPNAME = '")
        sQuery.Append(Replace(Me.Entity_Name, "'", "''"))
        sQuery.Append("' and MDTMASTER.IDICS = ?")

        Dim sIdIcs As String = Convert.ToString(p_oHashMandatValue.Item("IDICS"))

        p_oCmd.CommandText = sQuery.ToString()
        sQuery.Remove(0, sQuery.Length)

        ' The declared size is kept at least 1, so an empty IDICS still gets a valid parameter
        ' length.
        p_oCmd.Parameters.Append(p_oCmd.CreateParameter("IDICS", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Max(1, sIdIcs.Length), sIdIcs))
        Try
            rsTmp = p_oCmd.Execute()
        Finally
            ' The parameter is deleted even if Execute throws, so the next statement run on p_oCmd
            ' does not carry a leftover IDICS.
            p_oCmd.Parameters.Delete("IDICS")
        End Try

        ' If several rows match, only the first row's IDMANDAT is returned.
        If Not rsTmp.EOF Then
            sIdentifiantMandat = rsTmp.Fields("IDMANDAT").Value.ToString
        End If

        rsTmp.Close()
        rsTmp = Nothing
        sQuery = Nothing

        Return sIdentifiantMandat

    End Function

#End Region

End Class
