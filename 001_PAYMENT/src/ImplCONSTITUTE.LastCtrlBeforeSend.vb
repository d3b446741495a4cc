' Verifies, just before sending, that payment rows in table VIR have an operation date far enough
' ahead, and updates each remittance's status from the result. m_ProcessRmForGen selects the
' remittances that are ready for generation and calls m_LastCtrlBeforeSend for each one.
' m_LastCtrlBeforeSend works out a minimum date of today plus a number of days taken from the
' row's payment profile. Each VIR row dated before that minimum is then handled according to the
' CORRECT_DATE_OF_REM option: it is moved forward, given status 19, or given status 13. Both
' methods run every query through the caller's single ADODB command and a single StringBuilder,
' which is cleared right after each CommandText assignment.
Imports System.Text
Imports System.IO

Partial Public Class ImplCONSTITUTE
Inherits BASE

#Region "Private Functionss"

#Region "Process for remmitance : Refuse payment : Amount equal to 0"


  ''' <summary>
  ''' Returns "" when no row of the remittance is dated too early, and the CORRECT_DATE_OF_REM value
  ''' when at least one row is. When Gen_Rpt is set and a report writer is given, the checked rows
  ''' are written inside a trs element.
  ''' </summary>
  Private Function m_LastCtrlBeforeSend(ByVal p_strIdRemise As String _
                                     , ByVal p_strVirType As String _
                                     , ByRef p_oCmd As ADODB.Command _
                                     , ByRef p_objOption As REQUESTDATA _
                                     , ByRef p_oRptFile As System.IO.StreamWriter) As String

    ' Once set, this keeps the option value for every later row. The option does not change during
    ' the call, so later rows can only set it to the same value.
    Dim l_strReturnStatus As String = ""
    ' Reused for every query; each statement is built, copied into CommandText and then emptied
    ' with Remove before the next one is built.
    Dim l_strSQL As New System.Text.StringBuilder("", 512)

    Dim l_oDbRS As ADODB.Recordset = Nothing
    ' The waiting period, form name and sequence flag carry over from earlier rows and are
    ' refreshed only when the profile changes.
    Dim l_strWaitingPeriod As String = ""
    Dim l_strRank As String = ""
    Dim l_tabBuffer As Array
    Dim l_intI As Integer
    Dim l_strFomatOpDate As String = ""
    Dim l_blnStatusToUpdate As Boolean = False
    Dim l_strIdProfil As String = ""
    Dim l_strProformName As String = ""
    ' Set only for VIR type "6". For other types it stays "", so an "SDD" waiting period gives
    ' rank "1".
    Dim l_strPROFORMUSESEQNUMGEN As String = ""

    If Gen_Rpt AndAlso Not p_oRptFile Is Nothing Then
      p_oRptFile.Write("<trs idrm=""{0}"">", p_strIdRemise)
    End If

    ' Only option values "0", "1" and "2" trigger the check. Any other value skips all queries and
    ' returns "", and the report gets an empty trs element.
    If (String.Compare(p_objOption.Item("CORRECT_DATE_OF_REM").ToString, "0") = 0 OrElse _
            String.Compare(p_objOption.Item("CORRECT_DATE_OF_REM").ToString, "1") = 0 OrElse _
            String.Compare(p_objOption.Item("CORRECT_DATE_OF_REM").ToString, "2") = 0) Then

      ' Reads every VIR row of the remittance and type for this entity: column 0 is IDTRSVIR and
      ' column 1 is IDPROFIL.
      l_strSQL.Append("SELECT IDTRSVIR,IDPROFIL FROM VIR WHERE VPNAME = '")
      l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
      l_strSQL.Append("' AND IDREMISE = ")
      l_strSQL.Append(p_strIdRemise)
      l_strSQL.Append(" AND VIR_TYPE = ")
      l_strSQL.Append(p_strVirType)

      p_oCmd.CommandText = l_strSQL.ToString
      l_strSQL.Remove(0, l_strSQL.Length)


      l_oDbRS = p_oCmd.Execute
      If Not l_oDbRS.EOF Then

        ' GetRows returns an array indexed (field, row), so GetLength(1) is the row count and
        ' GetValue(0, i) is row i's IDTRSVIR.
        l_tabBuffer = l_oDbRS.GetRows

        ' Closed before the loop because the same command runs the nested queries below.
        l_oDbRS.Close() : l_oDbRS = Nothing

        'Recupaaration du mode de calul de date
        For l_intI = 0 To l_tabBuffer.GetLength(1) - 1

          l_blnStatusToUpdate = False

          ' l_strIdProfil starts as "", so the first row always looks up its profile. Example:
          ' profiles 4, 4, 7 give two lookups, and the second row reuses the first row's values.
          If Not String.Compare(l_strIdProfil, l_tabBuffer.GetValue(1, l_intI).ToString) = 0 Then

            l_strIdProfil = l_tabBuffer.GetValue(1, l_intI).ToString

            l_strSQL.Append("select PROFORMNAME from PROFIL_PAY WHERE IDPROFIL = ")
            l_strSQL.Append(l_tabBuffer.GetValue(1, l_intI).ToString)

            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)

            l_oDbRS = p_oCmd.Execute
            If Not l_oDbRS.EOF Then

              ' If PROFIL_PAY has no row, the form name from the previous profile is kept.
              l_strProformName = l_oDbRS.Fields("PROFORMNAME").Value.ToString

            End If

            l_oDbRS.Close() : l_oDbRS = Nothing

            ' The VIR type code chooses which profile key holds the deadline. For a type outside 1
            ' to 6 the waiting period keeps its earlier value, which is "" at first, so the row is
            ' not checked.
            If String.Compare(p_strVirType, "1") = 0 Then

              l_strWaitingPeriod = Me.GetValueProfilEx(Service_Name, Dsn_App, l_strProformName, "Vtremittancedeadline", "")

            ElseIf String.Compare(p_strVirType, "2") = 0 Then

              l_strWaitingPeriod = Me.GetValueProfilEx(Service_Name, Dsn_App, l_strProformName, "Vdremittancedeadline", "")

            ElseIf String.Compare(p_strVirType, "3") = 0 Then

              l_strWaitingPeriod = Me.GetValueProfilEx(Service_Name, Dsn_App, l_strProformName, "Viremittancedeadline", "")


            ElseIf String.Compare(p_strVirType, "4") = 0 Then
              l_strWaitingPeriod = Me.GetValueProfilEx(Service_Name, Dsn_App, l_strProformName, "Vcremittancedeadline", "")

            ElseIf String.Compare(p_strVirType, "5") = 0 Then

              l_strWaitingPeriod = Me.GetValueProfilEx(Service_Name, Dsn_App, l_strProformName, "chqremittancedeadline", "")

            ElseIf String.Compare(p_strVirType, "6") = 0 Then

              l_strWaitingPeriod = Me.GetValueProfilEx(Service_Name, Dsn_App, l_strProformName, "prremittancedeadline", "")

              ' Defaults to "YES" when the profile has no prusesequence key.
              l_strPROFORMUSESEQNUMGEN = Me.GetValueProfilEx(Service_Name, Dsn_App, l_strProformName, "prusesequence", "YES")

            End If

          End If

          ' An empty waiting period leaves the row unchecked and unchanged.
          If Not String.IsNullOrEmpty(l_strWaitingPeriod) Then

            ' "SDD" is not a number of days, so a rank is derived. With sequencing on, the
            ' database function GroupPrelevByRank decides: a result of 0 or 1 gives 5 days, and
            ' any other result gives 2. With sequencing off the rank is 1. Any other waiting
            ' period is put into the SQL as the day count itself.
            If String.Compare(l_strWaitingPeriod, "SDD") = 0 Then

              If String.Compare(l_strPROFORMUSESEQNUMGEN, "YES") = 0 Then

                ' Dsn_FiType 2 uses Oracle syntax (DUAL, no schema prefix); the other branch uses
                ' the SQL Server form with the dbo prefix.
                If Dsn_FiType = 2 Then

                  l_strSQL.Append("SELECT GroupPrelevByRank(")
                  l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)
                  l_strSQL.Append(") AS RANK FROM DUAL")

                Else

                  l_strSQL.Append("select dbo.GroupPrelevByRank(")
                  l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)
                  l_strSQL.Append(") AS RANK")

                End If


                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)

                l_oDbRS = p_oCmd.Execute
                ' If the function returns no row, l_strRank keeps its previous value.
                If Not l_oDbRS.EOF Then

                  If CInt(l_oDbRS.Fields("RANK").Value) = 0 OrElse _
                       CInt(l_oDbRS.Fields("RANK").Value) = 1 Then

                    l_strRank = "5"

                  Else

                    l_strRank = "2"

                  End If

                End If

                l_oDbRS.Close() : l_oDbRS = Nothing

              Else

                l_strRank = "1"

              End If

            Else

              l_strRank = l_strWaitingPeriod

            End If

            ' DATA is 1 when OP_DATE falls on or after today's midnight plus rank days. Example:
            ' with rank "2", a row dated tomorrow gets DATA 0 and is flagged, while one dated the
            ' day after tomorrow passes.
            l_strSQL.Append("SELECT IDTRSVIR,REFERENCE,OP_DATE,AMOUNT,CURRENCY_AMOUNT,")

            If Dsn_FiType = 2 Then

              l_strSQL.Append("CASE WHEN OP_DATE ")
              l_strSQL.Append(" >= trunc(SYSDATE) + ")
              l_strSQL.Append(l_strRank)
              l_strSQL.Append(" THEN 1 ELSE 0 END AS DATA")

            Else

              l_strSQL.Append("CASE WHEN OP_DATE ")
              ' Casting getdate() to float and flooring it drops the time of day. Adding the rank
              ' then adds whole days.
              l_strSQL.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
              l_strSQL.Append(l_strRank)
              l_strSQL.Append(" THEN 1 ELSE 0 END AS DATA")

            End If

            l_strSQL.Append(" FROM VIR WHERE VPNAME='")
            l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
            l_strSQL.Append("' AND IDTRSVIR = ")
            l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)

            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)

            l_oDbRS = p_oCmd.Execute

            If Not l_oDbRS.EOF Then

              ' Only rows dated too early are flagged for the update below and written to the
              ' report.
              If CInt(l_oDbRS.Fields("DATA").Value) <> 1 Then

                l_strReturnStatus = p_objOption.Item("CORRECT_DATE_OF_REM").ToString
                l_blnStatusToUpdate = True

                If Gen_Rpt AndAlso Not p_oRptFile Is Nothing Then

                  ' The report date uses month-first order for the US English locale and day-first
                  ' order for any other locale.
                  If GetThreadLocale() = CLocaleId.CEnglish_United_States Then

                    l_strFomatOpDate = CDate(l_oDbRS.Fields("OP_DATE").Value).ToString("MM/dd/yyyy")
                  Else
                    l_strFomatOpDate = CDate(l_oDbRS.Fields("OP_DATE").Value).ToString("dd/MM/yyyy")

                  End If

                  ' Option "1" writes a cdrm element and option "2" writes a row element; option
                  ' "0" writes no per-row element. The amount is rounded to 3 decimals and then
                  ' formatted with the row's currency.
                  If String.Compare(p_objOption.Item("CORRECT_DATE_OF_REM").ToString, "1") = 0 Then
                    p_oRptFile.Write("<cdrm><id>{0}</id><ref><![CDATA[{1}]]></ref><date>{2}</date><a>{3}</a><c>{4}</c></cdrm>", _
                    l_oDbRS.Fields("IDTRSVIR").Value.ToString, l_oDbRS.Fields("REFERENCE").Value.ToString, l_strFomatOpDate, FormatISOAmount(l_oDbRS.Fields("CURRENCY_AMOUNT").Value.ToString, Math.Round(AmountToDbl(l_oDbRS.Fields("AMOUNT").Value.ToString), 3)), l_oDbRS.Fields("CURRENCY_AMOUNT").Value.ToString)
                  ElseIf String.Compare(p_objOption.Item("CORRECT_DATE_OF_REM").ToString, "2") = 0 Then
                    p_oRptFile.Write("<row><id>{0}</id><ref><![CDATA[{1}]]></ref><date>{2}</date><a>{3}</a><c>{4}</c></row>", _
                    l_oDbRS.Fields("IDTRSVIR").Value.ToString, l_oDbRS.Fields("REFERENCE").Value.ToString, l_strFomatOpDate, FormatISOAmount(l_oDbRS.Fields("CURRENCY_AMOUNT").Value.ToString, Math.Round(AmountToDbl(l_oDbRS.Fields("AMOUNT").Value.ToString), 3)), l_oDbRS.Fields("CURRENCY_AMOUNT").Value.ToString)

                  End If

                End If

              End If

            End If

            l_oDbRS.Close() : l_oDbRS = Nothing

            ' Option "1" moves the date. The history row is inserted first, with status 6 and
            ' cause 10, so it copies the old OP_DATE before the update overwrites it. This branch
            ' does not change the VIR status.
            If l_blnStatusToUpdate Then

              'Update operation date
              If String.Compare(p_objOption.Item("CORRECT_DATE_OF_REM").ToString, "1") = 0 Then
                'Add status history
                l_strSQL.Append("insert into STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,IDCAUSE, OP_DATE) ")
                l_strSQL.Append(" select ")
                l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)
                ' The ODBC escape {fn now()} gives the current time in both database dialects.
                l_strSQL.Append(",6,{fn now()}")
                l_strSQL.Append(",'")
                l_strSQL.Append(If(Me.User_Name, "").Replace("'", "''"))
                l_strSQL.Append("'")
                l_strSQL.Append(",N'")
                l_strSQL.Append(Me.FullUser_Name.Replace("'", "''"))
                l_strSQL.Append("',10,VIR.OP_DATE FROM VIR WHERE IDTRSVIR = ")
                l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)
                l_strSQL.Append(" AND VPNAME = '")
                l_strSQL.Append(If(Me.Entity_Name, "").Replace("'", "''"))
                l_strSQL.Append("'")

                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                'Update operation
                If Dsn_FiType = 2 Then

                  ' Sets OP_DATE to exactly the minimum date tested above, so the row would pass a
                  ' later run of this check.
                  l_strSQL.Append("UPDATE VIR SET OP_DATE = trunc(SYSDATE) + ")
                  l_strSQL.Append(l_strRank)
                  l_strSQL.Append(" WHERE IDTRSVIR = ")
                  l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)
                  l_strSQL.Append(" AND VPNAME = '")
                  l_strSQL.Append(If(Me.Entity_Name, "").Replace("'", "''"))
                  l_strSQL.Append("'")

                Else

                  l_strSQL.Append("UPDATE VIR SET OP_DATE = CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                  l_strSQL.Append(l_strRank)
                  l_strSQL.Append(" WHERE IDTRSVIR = ")
                  l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)
                  l_strSQL.Append(" AND VPNAME = '")
                  l_strSQL.Append(If(Me.Entity_Name, "").Replace("'", "''"))
                  l_strSQL.Append("'")

                End If

                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

              ElseIf String.Compare(p_objOption.Item("CORRECT_DATE_OF_REM").ToString, "0") = 0 Then
                'Update status
                l_strSQL.Append("UPDATE VIR SET STATUS = 19 WHERE IDTRSVIR = ")
                ' Option "0" sets VIR status 19 and logs it with cause 6, leaving OP_DATE
                ' unchanged.
                l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)
                l_strSQL.Append(" AND VPNAME = '")
                l_strSQL.Append(If(Me.Entity_Name, "").Replace("'", "''"))
                l_strSQL.Append("'")

                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                'Add status history
                l_strSQL.Append("insert into STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,IDCAUSE) ")
                ' Unlike the option "1" history row, this one has no OP_DATE column, because the
                ' date is left as it was.
                l_strSQL.Append(" values ( ")
                l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)
                l_strSQL.Append(",19,{fn now()}")
                l_strSQL.Append(",'")
                l_strSQL.Append(If(Me.User_Name, "").Replace("'", "''"))
                l_strSQL.Append("'")
                l_strSQL.Append(",N'")
                l_strSQL.Append(Me.FullUser_Name.Replace("'", "''"))
                l_strSQL.Append("',6)")

                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

              ElseIf String.Compare(p_objOption.Item("CORRECT_DATE_OF_REM").ToString, "2") = 0 Then

                'Update status
                l_strSQL.Append("UPDATE VIR SET STATUS = 13 WHERE IDTRSVIR = ")
                ' Option "2" sets VIR status 13 and logs it with cause 6, again leaving OP_DATE
                ' unchanged.
                l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)
                l_strSQL.Append(" AND VPNAME = '")
                l_strSQL.Append(If(Me.Entity_Name, "").Replace("'", "''"))
                l_strSQL.Append("'")

                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                'Add status history
                l_strSQL.Append("insert into STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,IDCAUSE) ")
                l_strSQL.Append(" values ( ")
                l_strSQL.Append(l_tabBuffer.GetValue(0, l_intI).ToString)
                l_strSQL.Append(",13,{fn now()}")
                l_strSQL.Append(",'")
                l_strSQL.Append(If(Me.User_Name, "").Replace("'", "''"))
                l_strSQL.Append("'")
                l_strSQL.Append(",N'")
                l_strSQL.Append(Me.FullUser_Name.Replace("'", "''"))
                l_strSQL.Append("',6)")

                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
              End If
            End If

          End If

        Next

      Else

        ' A remittance with no matching VIR rows leaves the result "".
        l_oDbRS = Nothing

      End If

    End If

    ' Closes the trs element opened at the start, including when no check ran.
    If Gen_Rpt AndAlso Not p_oRptFile Is Nothing Then
      p_oRptFile.Write("</trs>")
    End If

    l_strSQL = Nothing

    ' Only "", "0", "1" or "2" can be returned, because the option was tested against those three
    ' values before any assignment.
    Return l_strReturnStatus

  End Function

  ''' <summary>
  ''' Runs the last check on every eligible remittance of one VIR type and sets each remittance's
  ''' status from the result. Any error is rethrown as a COM exception with code 11021.
  ''' </summary>
  Private Sub m_ProcessRmForGen(ByRef p_oCmd As ADODB.Command _
                              , ByVal p_strVirType As String _
                              , ByRef p_objOption As REQUESTDATA)

    Dim l_strSQL As New System.Text.StringBuilder("", 512)
    Dim l_oDbRS As ADODB.Recordset = Nothing
    Dim l_strStatus As String = ""
    Dim l_strStatusLastCtrl As String = ""

    Try

      ' Picks remittances in status 2 or 3 whose VIR rows belong to a category of the same
      ' transaction type and entity. GROUP BY gives one row per remittance.
      l_strSQL.Append("SELECT VIR.IDREMISE FROM VIR,CAT_TRANS_PAY,REMISE WHERE REMISE.STATUS IN (2,3) AND REMISE.IDREMISE = VIR.IDREMISE ")
      l_strSQL.Append(" AND VIR.VIR_TYPE = ")
      l_strSQL.Append(p_strVirType)
      l_strSQL.Append(" AND VIR.VPNAME = '")
      l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
      l_strSQL.Append("' AND VIR.IDCAT = CAT_TRANS_PAY.IDCAT")
      l_strSQL.Append(" AND CAT_TRANS_PAY.TYPETRANS = ")
      l_strSQL.Append(p_strVirType)
      l_strSQL.Append(" AND CAT_TRANS_PAY.VPNAME = '")
      l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))

      '!!! Avoid the processING of remmitance which has already been selected by the user, as a result of a "Mass save-sending" request	
      l_strSQL.Append("' AND  VIR.IDBATCH IS NULL AND VIR.IDREMISE not in (")
      ' Remittances assigned to a batch (IDBATCH not null) are also skipped.
      l_strSQL.Append(" SELECT TRSWITHRMVAL.IDREMISE FROM TRSWITHRMVAL WHERE ")
      l_strSQL.Append(" TRSWITHRMVAL.VPNAME = '")
      l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
      l_strSQL.Append("'")
      l_strSQL.Append(" AND TRSWITHRMVAL.VIR_TYPE = ")
      l_strSQL.Append(p_strVirType)
      l_strSQL.Append(")")

      ' A category with no DAYBEFOREEXECGEN is always eligible. Otherwise the current time must be
      ' on or after OP_DATE minus that many days. Example: with OP_DATE on the 10th and 3 days,
      ' rows become eligible from the 7th. Each branch uses that dialect's current-time function.
      If Dsn_FiType = 2 Then

        l_strSQL.Append(" AND CASE WHEN CAT_TRANS_PAY.DAYBEFOREEXECGEN IS NULL THEN 1 WHEN SYSDATE >= VIR.OP_DATE - CAT_TRANS_PAY.DAYBEFOREEXECGEN THEN 1 ELSE 0 END = 1 GROUP BY VIR.IDREMISE")

      ElseIf Dsn_FiType = 3 Then

        l_strSQL.Append(" AND CASE WHEN CAT_TRANS_PAY.DAYBEFOREEXECGEN IS NULL THEN 1 WHEN CURRENT_TIMESTAMP >= VIR.OP_DATE - CAT_TRANS_PAY.DAYBEFOREEXECGEN THEN 1 ELSE 0 END = 1 GROUP BY VIR.IDREMISE")

      Else

        l_strSQL.Append(" AND CASE WHEN CAT_TRANS_PAY.DAYBEFOREEXECGEN IS NULL THEN 1 WHEN GetDate() >= VIR.OP_DATE - CAT_TRANS_PAY.DAYBEFOREEXECGEN THEN 1 ELSE 0 END = 1 GROUP BY VIR.IDREMISE")

      End If

      p_oCmd.CommandText = l_strSQL.ToString
      l_strSQL.Remove(0, l_strSQL.Length)

      ' This recordset stays open while m_LastCtrlBeforeSend executes other queries on the same
      ' command object.
      l_oDbRS = p_oCmd.Execute
      While Not l_oDbRS.EOF

        ' Control the operation date of the remmitance
        l_strStatusLastCtrl = Me.m_LastCtrlBeforeSend(l_oDbRS.Fields("IDREMISE").Value.ToString _
                                                      , p_strVirType _
                                                      , p_oCmd _
                                                      , p_objOption _
                                                      , Nothing)
        ' Update the remmitance
        If String.IsNullOrEmpty(l_strStatusLastCtrl) _
             OrElse String.Compare(l_strStatusLastCtrl, "1") = 0 Then

          l_strStatus = "7"

        ElseIf String.Compare(l_strStatusLastCtrl, "0") = 0 Then

          l_strStatus = "9"

        ElseIf String.Compare(l_strStatusLastCtrl, "2") = 0 Then

          l_strStatus = "6"

        End If

        'Update the status
        l_strSQL.Append(" UPDATE REMISE SET STATUS = ")
        l_strSQL.Append(l_strStatus)
        l_strSQL.Append(" WHERE VPNAME = '")
        l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
        l_strSQL.Append("' AND IDREMISE = ")
        l_strSQL.Append(l_oDbRS.Fields("IDREMISE").Value.ToString)

        p_oCmd.CommandText = l_strSQL.ToString
        l_strSQL.Remove(0, l_strSQL.Length)
        p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

        ' Each status change is also logged in STATUS_REMISE with the current time and user.
        l_strSQL.Append("INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES (")
        l_strSQL.Append(l_oDbRS.Fields("IDREMISE").Value.ToString)
        l_strSQL.Append(",")
        l_strSQL.Append(l_strStatus)
        l_strSQL.Append(",{fn now()},'")
        l_strSQL.Append(If(Me.User_Name, "").Replace("'", "''"))
        l_strSQL.Append("',N'")
        l_strSQL.Append(Me.FullUser_Name.Replace("'", "''"))
        l_strSQL.Append("')")

        p_oCmd.CommandText = l_strSQL.ToString
        l_strSQL.Remove(0, l_strSQL.Length)
        p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

        l_oDbRS.MoveNext()

      End While

      l_oDbRS.Close() : l_oDbRS = Nothing

    Catch ex As Exception

      ' Releases the open recordset before rethrowing. The stack trace is added as an HTML comment
      ' only while WriteStackTrace is false, and the flag is then set so later errors carry the
      ' message alone.
      Me.FreeDbContext(l_oDbRS, , , 0)

      If Not Me.WriteStackTrace Then

        Me.WriteStackTrace = True
        Me.RaiseComException("[11021]" & ex.Message & "<!--" & ex.StackTrace & "-->")

      Else

        Me.RaiseComException("[11021]" & ex.Message)

      End If

    Finally

      l_strSQL = Nothing
      l_strStatusLastCtrl = Nothing
      l_strStatus = Nothing

    End Try

  End Sub

#End Region

#End Region

End Class ' ImplCONSTITUTE
