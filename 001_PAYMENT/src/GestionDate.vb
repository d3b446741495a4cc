' Reads date-control settings, working calendars, cut-off times and category day rules from the
' database through ADODB, and moves a date when a calendar or cut-off rule does not allow it. Each
' class has a Load method that fills public fields from one query and usually sets m_bLoaded. The
' check methods test that flag, so Load has to run before them. Adjusted dates go back through
' ByRef Date parameters, and the Boolean result tells whether the date moved. CalendrierLoaded
' keeps Calendrier objects that are already loaded, found again by name.
Option Strict Off
Option Explicit On
Imports System
Imports Microsoft.VisualBasic
Imports ADODB

''' <summary>
''' Holds the per-entity control values that Load reads. All six stay 0 until Load finds a row.
''' </summary>
Public Class GestionDate
    Public m_iControleCalendriersVir As Integer
    Public m_iControleCutOffTimeVir As Integer
    Public m_iControleCalendriersOpa As Integer
    Public m_iDecalageDateAnterieurOpa As Integer
    Public m_iDecalageDateEgaleOpa As Integer
    Public m_iControleValDateVir As Integer

    ''' <summary>
    ''' Reads the GESTION_DATE row for pVPName into the six fields, with the name bound as a
    ''' parameter. A missing row is not an error: the fields are reset to 0 and True is returned.
    ''' False comes only from an exception, and the fields may then be partly updated.
    ''' </summary>
    Public Function Load(ByRef pConnection As Connection, ByRef pVPName As String) As Boolean
        Dim l_Cmd As New Command
        Dim l_Res As Recordset = Nothing
        Dim l_strSQL As String

        Try
            l_Cmd.ActiveConnection = pConnection


            l_strSQL = "select CTRL_CAL_VIR,CTRL_COT_VIR,CTRL_CAL_OPA,DATE_ANT_OPA,DATE_EGA_OPA,CTRL_DATE_VAL_VIR from GESTION_DATE where VPNAME=?"

            l_Cmd.CommandText = l_strSQL
            ' Len of a Nothing string is 0, and If(pVPName, "") passes an empty string instead of
            ' Nothing, so the parameter size is at least 1.
            l_Cmd.Parameters.Append(l_Cmd.CreateParameter("VPNAME", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(pVPName) + 1, If(pVPName, "")))

            l_Res = l_Cmd.Execute
            ' Only the first row is read. Option Strict Off lets each field value convert
            ' implicitly to Integer.
            If Not l_Res.EOF Then

                m_iControleCalendriersVir = l_Res.Fields("CTRL_CAL_VIR").Value
                m_iControleCutOffTimeVir = l_Res.Fields("CTRL_COT_VIR").Value
                m_iControleCalendriersOpa = l_Res.Fields("CTRL_CAL_OPA").Value
                m_iDecalageDateAnterieurOpa = l_Res.Fields("DATE_ANT_OPA").Value
                m_iDecalageDateEgaleOpa = l_Res.Fields("DATE_EGA_OPA").Value
                m_iControleValDateVir = l_Res.Fields("CTRL_DATE_VAL_VIR").Value

            Else
                m_iControleCalendriersVir = 0
                m_iControleCutOffTimeVir = 0
                m_iControleCalendriersOpa = 0
                m_iDecalageDateAnterieurOpa = 0
                m_iDecalageDateEgaleOpa = 0
                m_iControleValDateVir = 0
            End If

            l_Res.Close()
            l_Res = Nothing

            Return True

        Catch ex As Exception
            If Not l_Res Is Nothing AndAlso (l_Res.State And ObjectStateEnum.adStateOpen) <> 0 Then l_Res.Close()
            If Not l_Res Is Nothing Then l_Res = Nothing
            If Not l_Cmd Is Nothing Then l_Cmd = Nothing

            Return False
        End Try

    End Function


End Class

#Region "Calendriers"

''' <summary>
''' Pairs a calendar name with its loaded Calendrier for the CalendrierLoaded list.
''' </summary>
Public Class CalendrierItem
    Public m_Name As String
    Public m_Cal As Calendrier
End Class

''' <summary>
''' List of calendars already loaded, searched by name so one calendar need not be read twice.
''' </summary>
Public Class CalendrierLoaded
    Public m_arrCals As ArrayList = New ArrayList

    ''' <summary>
    ''' Appends without checking for an existing name and always returns True. A duplicate name adds
    ''' a second entry that Find never reaches, because Find stops at the first match.
    ''' </summary>
    Public Function Add(ByVal Name As String, ByRef pCal As Calendrier) As Boolean
        Dim l_Item As CalendrierItem

        l_Item = New CalendrierItem
        l_Item.m_Name = Name
        l_Item.m_Cal = pCal

        m_arrCals.Add(l_Item)

        Return True
    End Function

    ''' <summary>
    ''' Scans in insertion order. On a match pCal receives the stored reference and True is
    ''' returned; otherwise pCal is left as it was and False is returned.
    ''' </summary>
    Public Function Find(ByVal Name As String, ByRef pCal As Calendrier) As Boolean
        Dim l_Item As CalendrierItem

        For Each l_Item In m_arrCals
            If l_Item.m_Name = Name Then
                pCal = l_Item.m_Cal
                Return True
            End If
        Next

        Return False

    End Function

End Class

''' <summary>
''' Weekly closure flags and opening hours plus a yearly holiday list for one named calendar.
''' CheckDate uses only the closure flags and the holiday list, and only while m_bLoaded is True.
''' </summary>
Public Class Calendrier
    Public m_bLoaded As Boolean = False
    Public m_iAnnee As Integer
    ''' <summary>
    ''' A nonzero *Chome value marks that weekday as closed, and the same rule holds for every
    ''' weekday.
    ''' </summary>
    Public m_iLundiChome As Integer
    Public m_dtLundiDebut As Date
    Public m_dtLundiFin As Date
    Public m_iMardiChome As Integer
    Public m_dtMardiDebut As Date
    Public m_dtMardiFin As Date
    Public m_iMercrediChome As Integer
    Public m_dtMercrediDebut As Date
    Public m_dtMercrediFin As Date
    Public m_iJeudiChome As Integer
    Public m_dtJeudiDebut As Date
    Public m_dtJeudiFin As Date
    Public m_iVendrediChome As Integer
    Public m_dtVendrediDebut As Date
    Public m_dtVendrediFin As Date
    Public m_iSamediChome As Integer
    Public m_dtSamediDebut As Date
    Public m_dtSamediFin As Date
    Public m_iDimancheChome As Integer
    Public m_dtDimancheDebut As Date
    Public m_dtDimancheFin As Date
    ''' <summary>
    ''' Byte array of (month, day) pairs read from JCANNEE. A 255,255 pair ends the list early.
    ''' </summary>
    Public m_arrJourFeries As Array

    ''' <summary>
    ''' Fills the calendar from the CAL row named pCalName. An empty name returns True with
    ''' m_bLoaded False, so CheckDate then applies no calendar rule. A name with no row returns
    ''' False and also leaves m_bLoaded False.
    ''' </summary>
    Public Function Load(ByRef pConnection As Connection, ByRef pCalName As String) As Boolean
        Dim l_Cmd As New ADODB.Command
        Dim l_Res As ADODB.Recordset = Nothing
        Dim l_strSQL As String
        Dim l_blnFind As Boolean = False

        m_bLoaded = False
        If pCalName = "" Then
            Return True
        End If

        Try
            l_Cmd.ActiveConnection = pConnection

            l_strSQL = "select * from CAL where NOM_CALENDRIER=?"

            l_Cmd.CommandText = l_strSQL
            l_Cmd.Parameters.Append(l_Cmd.CreateParameter("NOM_CALENDRIER", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(pCalName) + 1, pCalName))

            l_Res = l_Cmd.Execute
            If Not l_Res.EOF Then

                m_iAnnee = l_Res.Fields("ANNEE").Value

                m_iLundiChome = l_Res.Fields("CHOME_LUNDI").Value
                m_dtLundiDebut = l_Res.Fields("HR_DEBUT_LUNDI").Value
                m_dtLundiFin = l_Res.Fields("HR_FIN_LUNDI").Value
                m_iMardiChome = l_Res.Fields("CHOME_MARDI").Value
                m_dtMardiDebut = l_Res.Fields("HR_DEBUT_MARDI").Value
                m_dtMardiFin = l_Res.Fields("HR_FIN_MARDI").Value

                m_iMercrediChome = l_Res.Fields("CHOME_MERCREDI").Value
                m_dtMercrediDebut = l_Res.Fields("HR_DEBUT_MERCREDI").Value
                m_dtMercrediFin = l_Res.Fields("HR_FIN_MERCREDI").Value

                m_iJeudiChome = l_Res.Fields("CHOME_JEUDI").Value
                m_dtJeudiDebut = l_Res.Fields("HR_DEBUT_JEUDI").Value
                m_dtJeudiFin = l_Res.Fields("HR_FIN_JEUDI").Value
                m_iVendrediChome = l_Res.Fields("CHOME_VENDREDI").Value
                m_dtVendrediDebut = l_Res.Fields("HR_DEBUT_VENDREDI").Value
                m_dtVendrediFin = l_Res.Fields("HR_FIN_VENDREDI").Value
                m_iSamediChome = l_Res.Fields("CHOME_SAMEDI").Value
                m_dtSamediDebut = l_Res.Fields("HR_DEBUT_SAMEDI").Value
                m_dtSamediFin = l_Res.Fields("HR_FIN_SAMEDI").Value
                m_iDimancheChome = l_Res.Fields("CHOME_DIMANCHE").Value
                m_dtDimancheDebut = l_Res.Fields("HR_DEBUT_DIMANCHE").Value
                m_dtDimancheFin = l_Res.Fields("HR_FIN_DIMANCHE").Value

                ' A null holiday column becomes an empty byte array, so the holiday loop in
                ' CheckDate runs zero times instead of failing on Nothing.
                If Not IsDBNull(l_Res.Fields("JCANNEE").Value) Then
                    m_arrJourFeries = l_Res.Fields("JCANNEE").Value

                Else
                    m_arrJourFeries = Array.CreateInstance(GetType(System.Byte), 0)
                End If

                l_blnFind = True
                m_bLoaded = True

            End If

            l_Res.Close()
            l_Res = Nothing

            Return l_blnFind

        Catch ex As Exception
            If Not l_Res Is Nothing AndAlso (l_Res.State And ObjectStateEnum.adStateOpen) <> 0 Then l_Res.Close()
            If Not l_Res Is Nothing Then l_Res = Nothing
            If Not l_Cmd Is Nothing Then l_Cmd = Nothing
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Moves p_Date by p_StepAdd days until it lands on an open, non-holiday day, then pushes it
    ''' p_AddDay more steps and checks each new date again. p_DateType 1 checks weekdays only, 2
    ''' checks holidays only and 3 checks both. Returns True when the date moved. p_Date and
    ''' p_AddDay are ByRef, so each recursive call updates the caller's values, and a nested call
    ''' can use up the remaining p_AddDay.
    ''' </summary>
    Public Function CheckDate(ByRef p_Date As Date, Optional ByRef p_AddDay As Integer = 0, Optional ByVal p_StepAdd As Integer = 1, Optional ByVal p_DateType As Integer = 3) As Boolean
        Dim l_Cpt As Integer
        CheckDate = False

        'Day
        If (p_DateType = 1 Or p_DateType = 3) And m_bLoaded = True Then
            ' Each weekday is tested against its own closure flag. On a match the date shifts one
            ' step and the recursive call checks the new date, so a run of closed days is skipped
            ' one step at a time.
            If (p_Date.DayOfWeek = System.DayOfWeek.Monday And m_iLundiChome <> 0) Or _
                (p_Date.DayOfWeek = System.DayOfWeek.Tuesday And m_iMardiChome <> 0) Or _
                (p_Date.DayOfWeek = System.DayOfWeek.Wednesday And m_iMercrediChome <> 0) Or _
                (p_Date.DayOfWeek = System.DayOfWeek.Thursday And m_iJeudiChome <> 0) Or _
                (p_Date.DayOfWeek = System.DayOfWeek.Friday And m_iVendrediChome <> 0) Or _
                (p_Date.DayOfWeek = System.DayOfWeek.Saturday And m_iSamediChome <> 0) Or _
                (p_Date.DayOfWeek = System.DayOfWeek.Sunday And m_iDimancheChome <> 0) Then
                p_Date = p_Date.AddDays(p_StepAdd)
                CheckDate(p_Date, p_AddDay, p_StepAdd, p_DateType)
                CheckDate = True
            End If
        End If

        'Feries
        If (p_DateType = 2 Or p_DateType = 3) And m_bLoaded = True Then
            ' Steps through the list two bytes at a time, comparing month and then day. The year
            ' is ignored, so each entry matches that date in any year.
            For l_Cpt = 0 To m_arrJourFeries.Length - 1 Step 2
                ' A 255,255 pair marks the end of the used entries.
                If CByte(m_arrJourFeries.GetValue(l_Cpt)) = 255 And CByte(m_arrJourFeries.GetValue(l_Cpt + 1)) = 255 Then
                    Exit For
                End If
                If p_Date.Month = CInt(m_arrJourFeries.GetValue(l_Cpt)) And p_Date.Day = CInt(m_arrJourFeries.GetValue(l_Cpt + 1)) Then
                    ' After a holiday shift the loop goes on with the next pair and compares later
                    ' entries against the date that has already moved.
                    p_Date = p_Date.AddDays(p_StepAdd)
                    CheckDate(p_Date, p_AddDay, p_StepAdd, p_DateType)
                    CheckDate = True
                End If
            Next
        End If

        'Sans commentaire, on pousse manuel
        If p_AddDay <> 0 Then
            ' This block runs whether or not the calendar is loaded. Each push lowers the shared
            ' counter before recursing, so pushing stops at 0. Example: Saturday and Sunday
            ' closed, a Friday with p_AddDay 1 and step 1. Friday passes both checks, the push
            ' moves it to Saturday with p_AddDay 0, that call shifts it to Sunday and then Monday,
            ' and the caller ends with Monday and True.
            p_Date = p_Date.AddDays(p_StepAdd)
            p_AddDay = p_AddDay - 1
            CheckDate(p_Date, p_AddDay, p_StepAdd, p_DateType)
            CheckDate = True
        End If
    End Function

End Class
#End Region

#Region "Cutoff time"
''' <summary>
''' Cut-off time kept as HH:MM text. CheckHour and CheckBankHour read the hour from the first two
''' characters and the minutes from index 3.
''' </summary>
Public Class CutOffTimeRef
    Public m_bLoaded As Boolean = False
    Public m_sCutOffTime As String

    ''' <summary>
    ''' Looks up the cut-off by IDCOT, which is joined into the SQL as an integer. A null CUTOFFTIME
    ''' falls back to 23:59 and still counts as found. No row returns False with m_bLoaded False and
    ''' leaves m_sCutOffTime unchanged.
    ''' </summary>
    Public Function LoadByID(ByRef pConnection As Connection, ByRef pIDCOT As Integer) As Boolean
        Dim l_Cmd As New ADODB.Command
        Dim l_Res As ADODB.Recordset = Nothing
        Dim l_strSQL As String
        Dim l_blnFind As Boolean = False

        m_bLoaded = False

        Try
            l_Cmd.ActiveConnection = pConnection

            l_strSQL = "select CUTOFFTIME from COT_DEFINITION where IDCOT=" & pIDCOT

            l_Cmd.CommandText = l_strSQL

            l_Res = l_Cmd.Execute
            If Not l_Res.EOF Then
                If Not IsDBNull(l_Res.Fields("CUTOFFTIME").Value) Then
                    ' Trimmed, so padding from the column does not shift the substrings the hour
                    ' checks read.
                    m_sCutOffTime = CStr(l_Res.Fields("CUTOFFTIME").Value).Trim()
                Else
                    m_sCutOffTime = "23:59"
                End If

                l_blnFind = True
                m_bLoaded = True
            End If

            l_Res.Close()
            l_Res = Nothing

            Return l_blnFind

        Catch ex As Exception
            If Not l_Res Is Nothing Then l_Res = Nothing
            If Not l_Cmd Is Nothing Then l_Cmd = Nothing
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same lookup keyed on entity, transfer type, currency, category and bank. The two integers
    ''' are joined into the SQL, and the three strings are bound as parameters, appended in the
    ''' order their ? markers appear.
    ''' </summary>
    Public Function LoadByUnique(ByRef pConnection As Connection, ByRef pVPNAME As String, ByRef pVIR_TYPE As Integer, ByRef pIDCAT As Integer, ByRef pBANQUE As String, ByRef pDEVISE As String) As Boolean
        Dim l_Cmd As New ADODB.Command
        Dim l_Res As ADODB.Recordset = Nothing
        Dim l_strSQL As String
        Dim l_blnFind As Boolean = False

        m_bLoaded = False

        Try
            l_Cmd.ActiveConnection = pConnection

            l_strSQL = "select CUTOFFTIME from COT_DEFINITION where VPNAME=? and VIR_TYPE=" & pVIR_TYPE & " and DEVISE=? and IDCAT=" & pIDCAT & " and BANQUE=?"

            l_Cmd.CommandText = l_strSQL
            l_Cmd.Parameters.Append(l_Cmd.CreateParameter("VPNAME", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(pVPNAME) + 1, If(pVPNAME, "")))
            l_Cmd.Parameters.Append(l_Cmd.CreateParameter("DEVISE", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(pDEVISE) + 1, If(pDEVISE, "")))
            l_Cmd.Parameters.Append(l_Cmd.CreateParameter("BANQUE", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(pBANQUE) + 1, If(pBANQUE, "")))

            l_Res = l_Cmd.Execute
            If Not l_Res.EOF Then
                If Not IsDBNull(l_Res.Fields("CUTOFFTIME").Value) Then
                    m_sCutOffTime = CStr(l_Res.Fields("CUTOFFTIME").Value).Trim()
                Else
                    m_sCutOffTime = "23:59"
                End If

                l_blnFind = True
                m_bLoaded = True
            End If

            l_Res.Close()
            l_Res = Nothing

            Return l_blnFind

        Catch ex As Exception
            If Not l_Res Is Nothing Then l_Res = Nothing
            If Not l_Cmd Is Nothing Then l_Cmd = Nothing
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Finds the cut-off that matches a VIR row's entity, type, currency, category and issuing
    ''' bank. The left outer join keeps the VIR row when no definition matches, which gives a null
    ''' CUTOFFTIME and so 23:59 with m_bLoaded True. Only a missing VIR row returns False.
    ''' </summary>
    Public Function LoadByVIR(ByRef pConnection As Connection, ByRef pIDTRSVIR As Integer) As Boolean
        Dim l_Cmd As New ADODB.Command
        Dim l_Res As ADODB.Recordset = Nothing
        Dim l_strSQL As String
        Dim l_blnFind As Boolean = False

        m_bLoaded = False

        Try
            l_Cmd.ActiveConnection = pConnection

            l_strSQL = "select COT_DEFINITION.CUTOFFTIME from VIR " & _
                        " left outer join COT_DEFINITION on COT_DEFINITION.VPNAME=VIR.VPNAME and COT_DEFINITION.VIR_TYPE=VIR.VIR_TYPE and COT_DEFINITION.DEVISE=VIR.CURRENCY_AMOUNT and COT_DEFINITION.IDCAT=VIR.IDCAT and COT_DEFINITION.BANQUE=VIR.BANKEMET" & _
                        " where VIR.IDTRSVIR=" & pIDTRSVIR

            l_Cmd.CommandText = l_strSQL

            l_Res = l_Cmd.Execute
            If Not l_Res.EOF Then
                If Not IsDBNull(l_Res.Fields("CUTOFFTIME").Value) Then
                    m_sCutOffTime = CStr(l_Res.Fields("CUTOFFTIME").Value).Trim()
                Else
                    m_sCutOffTime = "23:59"
                End If

                l_blnFind = True
                m_bLoaded = True
            End If

            l_Res.Close()
            l_Res = Nothing

            Return l_blnFind

        Catch ex As Exception
            If Not l_Res Is Nothing Then l_Res = Nothing
            If Not l_Cmd Is Nothing Then l_Cmd = Nothing
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Moves p_Date one day forward when it is today's date and the current local time has reached
    ''' the cut-off. p_Date has to carry no time part, because it is compared with today at
    ''' midnight. Example: with a cut-off of 17:30, a time of 17:30 or 17:45 on the same day gives
    ''' tomorrow and True, while 17:29 leaves the date unchanged.
    ''' </summary>
    Public Function CheckHour(ByRef p_Date As Date) As Boolean
        Dim l_currentDate As Date
        Dim l_currentHour As Integer
        Dim l_currentMin As Integer
        l_currentDate = DateTime.Now

        ' Without a loaded cut-off the date is never moved.
        If m_bLoaded = False Then Return False


        CheckHour = False
        ' Needs at least five characters. The minute digits start after the separator at index 2.
        l_currentHour = CInt((m_sCutOffTime.Substring(0, 2)))
        l_currentMin = CInt((m_sCutOffTime.Substring(3, 2)))
        If Date.Compare(l_currentDate.Date, p_Date) = 0 AndAlso (l_currentDate.Hour > l_currentHour Or (l_currentDate.Hour = l_currentHour And l_currentDate.Minute >= l_currentMin)) Then
            p_Date = p_Date.AddDays(1)
            CheckHour = True
        End If

        Return CheckHour
    End Function

    ''' <summary>
    ''' Same test as CheckHour, but the cut-off hour is shifted by DECAL_HO from the ENTITE row
    ''' whose VPNAME equals p_Bank. Example: a cut-off of 16:00 with DECAL_HO 2 moves the date only
    ''' from 18:00 on.
    ''' </summary>
    Public Function CheckBankHour(ByRef pConnection As Connection, ByRef p_Bank As String, ByRef p_Date As Date) As Boolean
        Dim l_Cmd As New ADODB.Command
        Dim l_Res As ADODB.Recordset = Nothing
        Dim l_strSQL As String
        Dim l_currentDate As Date
        Dim l_currentHour As Integer
        Dim l_currentMin As Integer
        Dim l_Decal As Integer

        l_currentDate = DateTime.Now

        If m_bLoaded = False Then Return False

        'Recup du décalage heure ouvre pour la banque si pas de decalage ou erreur : 0
        CheckBankHour = False

        ' A missing row or any database error leaves the shift at 0, so the plain cut-off applies
        ' and the hour test still runs.
        l_Decal = 0
        Try
            l_Cmd.ActiveConnection = pConnection

            l_strSQL = "select DECAL_HO from ENTITE" & _
                        " where VPNAME=?"

            l_Cmd.CommandText = l_strSQL
            l_Cmd.Parameters.Append(l_Cmd.CreateParameter("VPNAME", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(p_Bank) + 1, If(p_Bank, "")))

            l_Res = l_Cmd.Execute
            If Not l_Res.EOF Then
                l_Decal = l_Res.Fields("DECAL_HO").Value
            End If

            l_Res.Close()
            l_Res = Nothing

            If Not l_Res Is Nothing Then l_Res = Nothing
            If Not l_Cmd Is Nothing Then l_Cmd = Nothing

        Catch ex As Exception
            If Not l_Res Is Nothing AndAlso (l_Res.State And ObjectStateEnum.adStateOpen) <> 0 Then l_Res.Close()
            If Not l_Res Is Nothing Then l_Res = Nothing
            If Not l_Cmd Is Nothing Then l_Cmd = Nothing
        End Try

        ' The hour is not wrapped. If the sum is 24 or more, the current hour (0 to 23) can never
        ' reach it, so the date is never moved.
        l_currentHour = CInt((m_sCutOffTime.Substring(0, 2))) + l_Decal
        l_currentMin = CInt((m_sCutOffTime.Substring(3, 2)))
        If Date.Compare(l_currentDate.Date, p_Date) = 0 AndAlso (l_currentDate.Hour > l_currentHour Or (l_currentDate.Hour = l_currentHour And l_currentDate.Minute >= l_currentMin)) Then
            p_Date = p_Date.AddDays(1)
            CheckBankHour = True
        End If

        Return CheckBankHour
    End Function

End Class
#End Region

#Region "CategorieCondition"
''' <summary>
''' Day rule for a category and bank. m_iType and m_iNbDays come from CAT_CONDITION, and m_iStepDir
''' holds the direction, 1 or -1, taken from the category's transaction type.
''' </summary>
Public Class CategorieCondition
    Public m_iType As Integer
    Public m_iNbDays As Integer
    Public m_iStepDir As Integer
    Public m_bLoaded As Boolean = False

    ''' <summary>
    ''' Tries the bank-specific condition first, then falls back to a query without the bank that
    ''' mainly supplies the direction. Returns True whenever no exception occurs, found or not.
    ''' m_bLoaded tells whether either query found a row.
    ''' </summary>
    Public Function Load(ByRef pConnection As Connection, ByRef pVPName As String, ByRef pIDCAT As Integer, ByRef pBANKEMET As String) As Boolean
        Dim l_Cmd As New Command
        Dim l_Res As Recordset = Nothing
        Dim l_strSQL As String
        Dim l_iTypeTrans As Integer

        m_bLoaded = False

        Try
            l_Cmd.ActiveConnection = pConnection


            l_strSQL = "select CAT_CONDITION.TYPE,CAT_CONDITION.NB_JOURS,CAT_TRANS_PAY.TYPETRANS from CAT_CONDITION" & _
                        " left outer join CAT_TRANS_PAY on CAT_TRANS_PAY.IDCAT=CAT_CONDITION.IDCAT" & _
                        " where CAT_CONDITION.VPNAME=? and CAT_CONDITION.IDCAT=" & pIDCAT & " and CAT_CONDITION.BANQUE=?"

            l_Cmd.CommandText = l_strSQL
            l_Cmd.Parameters.Append(l_Cmd.CreateParameter("VPNAME", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(pVPName) + 1, If(pVPName, "")))
            l_Cmd.Parameters.Append(l_Cmd.CreateParameter("BANQUE", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(pBANKEMET) + 1, If(pBANKEMET, "")))

            l_Res = l_Cmd.Execute
            If Not l_Res.EOF Then
                m_iType = l_Res.Fields("TYPE").Value
                m_iNbDays = l_Res.Fields("NB_JOURS").Value

                ' A null TYPETRANS from the outer join leaves l_iTypeTrans at 0, which gives
                ' direction -1. Only type 6 gives direction 1.
                If Not IsDBNull(l_Res.Fields("TYPETRANS").Value) Then l_iTypeTrans = l_Res.Fields("TYPETRANS").Value
                If l_iTypeTrans <> 6 Then
                    m_iStepDir = -1
                Else
                    m_iStepDir = 1
                End If

                m_bLoaded = True
            Else
                ' Values for no row: type -1, no days and no direction. They stay in place if the
                ' fallback also finds nothing.
                m_iType = -1
                m_iNbDays = 0
                m_iStepDir = 0
            End If

            l_Res.Close()
            l_Res = Nothing

            'Donc on test sans banque pour avoir le sens
            If m_bLoaded = False Then
                l_strSQL = "select CAT_TRANS_PAY.TYPETRANS from CAT_TRANS_PAY" & _
                           " where CAT_TRANS_PAY.VPNAME=? and CAT_TRANS_PAY.IDCAT=" & pIDCAT

                l_Cmd.CommandText = l_strSQL
                ' Deletes the second parameter (BANQUE, index 1), leaving VPNAME as the only value
                ' for the single ? in the fallback query.
                l_Cmd.Parameters.Delete(1)

                l_Res = l_Cmd.Execute
                If Not l_Res.EOF Then
                    l_iTypeTrans = l_Res.Fields("TYPETRANS").Value
                    If l_iTypeTrans <> 6 Then
                        m_iStepDir = -1
                    Else
                        m_iStepDir = 1
                    End If

                    ' A fallback row gives type 1 with zero days; only the direction comes from
                    ' the data.
                    m_iType = 1
                    m_iNbDays = 0

                    m_bLoaded = True
                End If

                l_Res.Close()
                l_Res = Nothing
            End If

            Return True

        Catch ex As Exception
            If Not l_Res Is Nothing AndAlso (l_Res.State And ObjectStateEnum.adStateOpen) <> 0 Then l_Res.Close()
            If Not l_Res Is Nothing Then l_Res = Nothing
            If Not l_Cmd Is Nothing Then l_Cmd = Nothing
            Return False
        End Try

    End Function

End Class
#End Region
