' Writes an XML export of database records selected by one request. ImplGenIntermediateFile first
' writes a <conf> header built from the request values. It then opens a connection inside a
' transaction and lets m_GetExpField fill the column list, base request text and field table. Next
' it assembles a WHERE-clause fragment in strExConstraints from the saved filter and from status,
' batch and date-window criteria, chosen by TYPETRANS and written in the SQL dialect picked by
' Dsn_FiType. m_RunRequest receives the open writer and all of these pieces; the transaction is
' then rolled back and </data> ends the document. FormatNumberList rebuilds comma-separated
' request values as parsed integer lists for the IN (...) clauses.
Imports System.Text
Imports SYSTRANS.LOGTRACE
Imports COMMONPAY.CHCKBASE
Imports COMMONPAY

Partial Public Class ImplEXP
    Inherits BASE

    ''' <summary>
    ''' Expects p_strXmlFile to be a path the process can create or overwrite, and p_oValues to
    ''' carry the request keys read below. TYPETRANS is read with ToString in most branches, so
    ''' callers must supply it. Every failure, whether file, database, parsing or conversion, ends
    ''' in the single Catch block, which releases resources and reports the error through
    ''' RaiseComException.
    ''' </summary>
    Public Sub ImplGenIntermediateFile(ByVal p_strXmlFile As String, ByRef p_oValues As REQUESTDATA)

        ' The ADO connection and command are created before the Try body runs, so the Catch block
        ' can hand both to FreeDbContext whichever step failed.
        Dim oExDbConnection As New ADODB.Connection
        Dim oExDbCommand As New ADODB.Command
        ' Field table shared by m_GetExpField and m_RunRequest; 200 is only the initial capacity,
        ' not a limit on the number of fields.
        Dim exFieldTable As Hashtable = New Hashtable(200)
        ' strExRequest and strExColumns are passed to m_GetExpField and then to m_RunRequest; 2048
        ' is a starting capacity and the builders grow as needed.
        Dim strExRequest As New StringBuilder("", 2048)
        Dim strExColumns As New StringBuilder("", 2048)
        ' Accumulates the WHERE-clause fragment. Every piece appended below starts with ' AND ',
        ' so this text has to follow an existing condition in the request that m_RunRequest runs.
        Dim strExConstraints As New StringBuilder("", 2048)
        ' Holds the two keyed fragments '700' and '711' used by the mandate filter branches.
        ' Hashtable.Add throws on a duplicate key, and each branch adds each key once.
        Dim exConstraintsTable As Hashtable = New Hashtable(2)
        ' Declared outside Try so the Catch block can close a writer opened before the failure.
        Dim streamWriter As System.IO.StreamWriter = Nothing
        ' Nesting level returned by BeginTrans. It stays 0 if an error occurs before the
        ' transaction starts, and FreeDbContext receives it in that state.
        Dim lngTrans As Integer = 0
        Try
            ' File.CreateText overwrites any existing file and writes UTF-8, which matches the
            ' encoding named in the prolog written next.
            streamWriter = System.IO.File.CreateText(p_strXmlFile)

            'Write XML prolog
            streamWriter.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>")

            ' The <conf> section always carries text elements i=5, 6 and 7 and a <transtype>
            ' element, each possibly empty. These are followed by at most one <mandat/> or
            ' <remise/> marker.
            streamWriter.Write("<data><conf>")

            'Date de génération de l'export
            streamWriter.Write("<text i=""5""><![CDATA[")
            ' In a .NET custom format string the '/' is replaced by the current culture's date
            ' separator, so the exact text depends on the thread culture.
            streamWriter.Write(System.DateTime.Now.ToString("yyyy/MM/dd"))
            streamWriter.Write("]]></text>")

            'Utilisateur lançant l'export
            streamWriter.Write("<text i=""6""><![CDATA[")
            ' The value goes inside CDATA unchanged, so characters such as < and & need no entity
            ' escaping here.
            streamWriter.Write(FullUser_Name)
            streamWriter.Write("]]></text>")

            'Nom du filtre
            If p_oValues.Item("FILTERNAME") Is Nothing Then
                ' A missing FILTERNAME still writes the element with empty content, so element i=7
                ' is present either way.
                streamWriter.Write("<text i=""7""><![CDATA[]]></text>")
            Else
                streamWriter.Write("<text i=""7""><![CDATA[")
                ' Any object stored under FILTERNAME is written through ToString, so a non-string
                ' value appears in its default text form.
                streamWriter.Write(p_oValues.Item("FILTERNAME").ToString())
                streamWriter.Write("]]></text>")
            End If


            'Maitre et virement
            If p_oValues.Item("TYPETRANS") Is Nothing Then
                streamWriter.Write("<transtype><![CDATA[]]></transtype>")
            Else
                streamWriter.Write("<transtype><![CDATA[")
                ' The raw TYPETRANS text is copied to the file before it is used below to pick
                ' tables and criteria.
                streamWriter.Write(p_oValues.Item("TYPETRANS").ToString())
                streamWriter.Write("]]></transtype>")

                ' String.Compare returns 0 only for equal text. A TYPETRANS of 7 points
                ' m_strVirTab and m_strStatusTab at the ORDERPAY tables.
                If String.Compare(p_oValues.Item("TYPETRANS").ToString(), "7") = 0 Then
                    ' These are instance fields, not locals. For other TYPETRANS values they keep
                    ' whatever they already held, and m_strStatusTab is read later by the
                    ' status-date subquery.
                    m_strVirTab = "ORDERPAYDATA"
                    m_strStatusTab = "ORDERPAYSTATUS"
                End If

            End If

            ' When TYPETRANS is 20, <mandat/> is written and typetransact is not examined.
            ' Otherwise a non-blank typetransact yields <remise/>, and when both tests fail no
            ' marker is written.
            If String.Compare(p_oValues.Item("TYPETRANS").ToString(), "20") = 0 Then
                'Mandat & virement
                streamWriter.Write("<mandat/>")
            ElseIf (p_oValues.Item("typetransact") IsNot Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("typetransact").ToString().Trim())) Then
                ' typetransact is a separate key from TYPETRANS; only a value that is non-blank
                ' after trimming produces this marker.
                streamWriter.Write("<remise/>")
            End If

            ' The header is finished before any database work starts, and m_RunRequest receives
            ' the same stream positioned right after </conf>.
            streamWriter.Write("</conf>")

            ' InitCommand prepares the command while no connection exists yet; the connection is
            ' attached only after it has been opened and initialised.
            InitCommand(oExDbCommand, True)

            ' The cursor location is set on the connection before Open, so recordsets created
            ' through this connection use the client cursor engine.
            oExDbConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' adXactBrowse lets reads see uncommitted changes. ADO applies IsolationLevel at the
            ' next BeginTrans, which is why it is set before the transaction begins below.
            If Dsn_FiType = 1 Then
                oExDbConnection.IsolationLevel = ADODB.IsolationLevelEnum.adXactBrowse
            End If


            ' Dsn_Fi supplies the connection string; InitConnection runs only once the connection
            ' is open.
            oExDbConnection.Open(Dsn_Fi)
            InitConnection(oExDbConnection)

            oExDbCommand.ActiveConnection = oExDbConnection
            ' BeginTrans returns the nesting level, 1 for a first transaction on this connection,
            ' and it is kept so the error path can pass it on.
            lngTrans = oExDbConnection.BeginTrans()

            ' A missing model is passed as an empty string. The builders and field table given
            ' here are the same objects later passed to m_RunRequest, together with
            ' strExConstraints.
            If p_oValues.Item("model") Is Nothing Then

                m_GetExpField("", strExColumns, strExRequest, exFieldTable, oExDbCommand, p_oValues)
            Else

                ' Whatever is stored under model is passed through ToString, so its text form
                ' selects the export model.
                m_GetExpField(p_oValues.Item("model").ToString(), strExColumns, strExRequest, exFieldTable, oExDbCommand, p_oValues)
            End If


            ' Without a filter key no saved-filter constraints are added; the request-specific
            ' criteria further down still apply.
            If Not p_oValues.Item("filter") Is Nothing Then
                If String.Compare(p_oValues.Item("TYPETRANS").ToString(), "3001") = 0 OrElse String.Compare(p_oValues.Item("TYPETRANS").ToString(), "-3") = 0 Then
                    ' For TYPETRANS 3001 or -3, fragment 700 limits mandates to groups of the
                    ' entity linked to User_Name in MDTEGRPUSR. Single quotes in Entity_Name and
                    ' User_Name are doubled, so a value like ab'c becomes ab''c inside the SQL
                    ' literal.
                    exConstraintsTable.Add("700", "MDTMASTER.IDMANDAT IN (SELECT MDTEGRPMDT.IDMANDAT FROM MDTEGRPMDT,MDTEGRP,MDTEGRPUSR WHERE MDTEGRPUSR.IDGRP = MDTEGRP.IDGRP AND MDTEGRPMDT.IDGRP = MDTEGRP.IDGRP AND MDTEGRP.VPNAME = '" & Replace(Entity_Name, "'", "''") & "' AND MDTEGRPUSR.VUNAME = '" & Replace(User_Name, "'", "''") & "'  AND *$*EXCEPT*$*)")

                    ' Fragment 711 keeps mandates of the entity that have at least one
                    ' MDTMASTERHST row with ID_ACTION 1, 2, 15 or 16 and STATUS 0 or 3; the max
                    ' with GROUP BY yields one row per such mandate. Both fragments end with the
                    ' *$*EXCEPT*$* marker and are handed, keyed, to FormatRequestWithException.
                    exConstraintsTable.Add("711", "MDTMASTER.IDMANDAT IN (SELECT MDTMASTERHST.IDMANDAT FROM (select max(DATE_TIME_CREA) AS DATE_TIME_CREA,IDMANDAT from MDTMASTERHST WHERE VPNAME='" & Replace(Entity_Name, "'", "''") & "' AND (ID_ACTION = 1 OR ID_ACTION = 2 OR ID_ACTION = 15 OR ID_ACTION = 16) AND (STATUS = 0 OR STATUS = 3) GROUP BY IDMANDAT) MDTMASTERHST WHERE *$*EXCEPT*$*)")

                    ' An empty filter string becomes 0 before the call. Any other value must
                    ' convert with CInt, so a non-numeric filter raises an exception that lands in
                    ' the Catch block.
                    FormatRequestWithException(oExDbCommand, If(String.IsNullOrEmpty(p_oValues.Item("filter").ToString()), 0, CInt(p_oValues.Item("filter").ToString())), strExConstraints, exConstraintsTable)

                ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "3002") = 0 Then
                    ' TYPETRANS 3002 uses the same two fragments, but the resulting constraints
                    ' are then wrapped in a subquery.
                    exConstraintsTable.Add("700", "MDTMASTER.IDMANDAT IN (SELECT MDTEGRPMDT.IDMANDAT FROM MDTEGRPMDT,MDTEGRP,MDTEGRPUSR WHERE MDTEGRPUSR.IDGRP = MDTEGRP.IDGRP AND MDTEGRPMDT.IDGRP = MDTEGRP.IDGRP AND MDTEGRP.VPNAME = '" & Replace(Entity_Name, "'", "''") & "' AND MDTEGRPUSR.VUNAME = '" & Replace(User_Name, "'", "''") & "'  AND *$*EXCEPT*$*)")

                    exConstraintsTable.Add("711", "MDTMASTER.IDMANDAT IN (SELECT MDTMASTERHST.IDMANDAT FROM (select max(DATE_TIME_CREA) AS DATE_TIME_CREA,IDMANDAT from MDTMASTERHST WHERE VPNAME='" & Replace(Entity_Name, "'", "''") & "' AND (ID_ACTION = 1 OR ID_ACTION = 2 OR ID_ACTION = 15 OR ID_ACTION = 16) AND (STATUS = 0 OR STATUS = 3) GROUP BY IDMANDAT) MDTMASTERHST WHERE *$*EXCEPT*$*)")

                    ' Same call as in the 3001 branch; only the wrapping that follows differs.
                    FormatRequestWithException(oExDbCommand, If(String.IsNullOrEmpty(p_oValues.Item("filter").ToString()), 0, CInt(p_oValues.Item("filter").ToString())), strExConstraints, exConstraintsTable)

                    'Contraintes des Mandats. 
                    'Tenir en compte que les mandats seulement affichés par l'utilisateur
                    strExConstraints.Insert(0, " AND MDTEUTILSDD.IDMANDAT IN (SELECT MDTMASTER.IDMANDAT FROM MDTMASTER WHERE MDTMASTER.VPNAME = '" & Replace(Entity_Name, "'", "''") & "' ")

                    ' Closes the parenthesis opened by the prefix inserted at position 0. The
                    ' filter's conditions thereby sit inside 'MDTEUTILSDD.IDMANDAT IN (SELECT
                    ' MDTMASTER.IDMANDAT FROM MDTMASTER WHERE VPNAME = ...' instead of applying to
                    ' the outer request directly.
                    strExConstraints.Append(")")
                Else
                    ' Every other transaction type turns the saved filter into constraints through
                    ' m_GetFilterConstraint, which receives the raw filter text rather than an
                    ' integer.
                    m_GetFilterConstraint(p_oValues.Item("filter").ToString(), strExConstraints, oExDbCommand)
                End If
            End If

            ' Reused by every date criterion below; each time it holds a signed day count read
            ' from the request.
            Dim iVal As Integer

            ' TYPETRANS 0 and -5 add no request criteria. For the rest: 20 and -2 filter on
            ' MANDAT; 3000 and -4 add nothing; 3001 and -3 filter on MDTMASTER; 3002 adds nothing
            ' beyond the wrapped filter above; every other value filters on the VIR alias.
            If String.Compare(p_oValues.Item("TYPETRANS").ToString(), "0") <> 0 _
              AndAlso String.Compare(p_oValues.Item("TYPETRANS").ToString(), "-5") <> 0 Then

                ' The SQL appended in this branch names MANDAT, so the request built by
                ' m_GetExpField must expose that alias for these clauses to resolve.
                If String.Compare(p_oValues.Item("TYPETRANS").ToString(), "20") = 0 _
                  OrElse String.Compare(p_oValues.Item("TYPETRANS").ToString(), "-2") = 0 Then
                    'Status des mandats
                    If Not p_oValues.Item("MDTES") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTES").ToString()) Then
                        ' FormatNumberList parses each comma-separated item, so '0, 3' becomes
                        ' '0,3'. A non-numeric item throws instead of being copied into the IN
                        ' list.
                        strExConstraints.Append(" AND MANDAT.STATUS in(")
                        strExConstraints.Append(FormatNumberList(p_oValues.Item("MDTES")))
                        strExConstraints.Append(")")
                    End If

                    'Création des mandats
                    If Not p_oValues.Item("MDTEDATECREA") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTEDATECREA").ToString()) Then
                        ' The day count is signed: -7 means the last seven days up to today, 5
                        ' means today through five days ahead, and 0 means today only. CType
                        ' accepts a numeric string such as '-7'; other text throws.
                        iVal = CType(p_oValues.Item("MDTEDATECREA"), Integer)
                        ' Three SQL forms are chosen by Dsn_FiType: 2 uses trunc and SYSDATE, 3
                        ' uses cast AS DATE and CURRENT_DATE, and any other value uses the
                        ' FLOOR(CAST(... AS float)) datetime form. Each strips the time of day so
                        ' that whole days are compared.
                        If Dsn_FiType = 2 Then
                            ' Example for iVal = -7: ' AND trunc(MANDAT.DATE_TIME_CREA) <=
                            ' trunc(SYSDATE) AND trunc(MANDAT.DATE_TIME_CREA) >= trunc(SYSDATE) -
                            ' 7'. This is an inclusive eight-day window ending today.
                            If iVal < 0 Then
                                strExConstraints.Append(" AND trunc(MANDAT.DATE_TIME_CREA) ")
                                strExConstraints.Append(" <= trunc(SYSDATE)")
                                strExConstraints.Append(" AND trunc(MANDAT.DATE_TIME_CREA) ")
                                strExConstraints.Append(" >= trunc(SYSDATE) - ")
                                ' Math.Abs gives the positive offset subtracted from today; the
                                ' sign is already expressed by the chosen comparison operators.
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal > 0 Then
                                ' For iVal = 3 the clauses read '>= trunc(SYSDATE)' and '<=
                                ' trunc(SYSDATE) + 3', so creation days from today through three
                                ' days ahead match.
                                strExConstraints.Append(" AND trunc(MANDAT.DATE_TIME_CREA) ")
                                strExConstraints.Append(" >= trunc(SYSDATE)")
                                strExConstraints.Append(" AND trunc(MANDAT.DATE_TIME_CREA) ")
                                strExConstraints.Append(" <= trunc(SYSDATE) + ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal = 0 Then
                                ' With iVal = 0 a single equality on the day replaces the two
                                ' bounds.
                                strExConstraints.Append(" AND trunc(MANDAT.DATE_TIME_CREA) ")
                                strExConstraints.Append(" = trunc(SYSDATE)")
                            End If
                        ElseIf Dsn_FiType = 3 Then
                            ' Same window in the CURRENT_DATE form. CURRENT_DATE carries no time
                            ' part, so only the column needs the cast.
                            If iVal < 0 Then
                                strExConstraints.Append(" AND cast(MANDAT.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" <= CURRENT_DATE")
                                strExConstraints.Append(" AND cast(MANDAT.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" >= CURRENT_DATE - ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal > 0 Then
                                strExConstraints.Append(" AND cast(MANDAT.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" >= CURRENT_DATE")
                                strExConstraints.Append(" AND cast(MANDAT.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" <= CURRENT_DATE + ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal = 0 Then
                                strExConstraints.Append(" AND cast(MANDAT.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" = CURRENT_DATE")
                            End If
                        Else
                            ' Casting a datetime to float gives days plus a fraction for the time
                            ' of day. FLOOR drops the fraction and the cast back yields midnight,
                            ' so adding or subtracting N moves by whole days.
                            If iVal < 0 Then
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MANDAT.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MANDAT.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal > 0 Then

                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MANDAT.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MANDAT.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal = 0 Then
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MANDAT.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                            End If
                        End If
                    End If

                    'Date de signature des mandats
                    If Not p_oValues.Item("MDTEDATES") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTEDATES").ToString()) Then
                        ' MDTEDATES uses the same signed-day convention as MDTEDATECREA, but the
                        ' date tested belongs to a history row rather than to the mandate itself.
                        iVal = CType(p_oValues.Item("MDTEDATES"), Integer)

                        ' The EXISTS keeps a mandate when MANDATHST has a row for it, other than
                        ' action 20, carrying the mandate's current status. Its parenthesis stays
                        ' open until the date clauses have been appended.
                        strExConstraints.Append(" AND EXISTS ( SELECT MDTEHST.IDMANDATHST FROM MANDATHST MDTEHST WHERE MDTEHST.ID_ACTION <> 20 AND MDTEHST.IDMANDAT = MANDAT.IDMANDAT AND MDTEHST.STATUS = MANDAT.STATUS ")
                        If Dsn_FiType = 2 Then
                            If iVal < 0 Then
                                strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                strExConstraints.Append(" <= trunc(SYSDATE)")
                                strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                strExConstraints.Append(" >= trunc(SYSDATE) - ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal > 0 Then
                                strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                strExConstraints.Append(" >= trunc(SYSDATE)")
                                strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                strExConstraints.Append(" <= trunc(SYSDATE) + ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal = 0 Then
                                strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                strExConstraints.Append(" = trunc(SYSDATE)")
                            End If
                        ElseIf Dsn_FiType = 3 Then
                            If iVal < 0 Then
                                strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" <= CURRENT_DATE")
                                strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" >= CURRENT_DATE - ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal > 0 Then
                                strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" >= CURRENT_DATE")
                                strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" <= CURRENT_DATE + ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal = 0 Then
                                strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" = CURRENT_DATE")
                            End If
                        Else
                            If iVal < 0 Then
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal > 0 Then

                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal = 0 Then
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                            End If

                        End If
                        ' Closes the EXISTS opened above. It is appended for every dialect,
                        ' including Dsn_FiType values other than 2 and 3.
                        strExConstraints.Append(")")
                    End If

                    'Date d'activation
                    If Not p_oValues.Item("MDTEAMD") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTEAMD").ToString()) Then
                        ' MDTEAMD looks for history rows with action 1 or 2 and status 0 or 3
                        ' dated inside the requested window.
                        iVal = CType(p_oValues.Item("MDTEAMD"), Integer)

                        strExConstraints.Append(" AND EXISTS ( SELECT MDTEHST.IDMANDATHST FROM MANDATHST MDTEHST WHERE MDTEHST.IDMANDAT = MANDAT.IDMANDAT AND MDTEHST.IDACTION IN (1,2) AND MDTEHST.STATUS IN (0,3)")
                        If Dsn_FiType = 2 Then
                            If iVal < 0 Then
                                strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                strExConstraints.Append(" <= trunc(SYSDATE)")
                                strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                strExConstraints.Append(" >= trunc(SYSDATE) - ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal > 0 Then
                                strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                strExConstraints.Append(" >= trunc(SYSDATE)")
                                strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                strExConstraints.Append(" <= trunc(SYSDATE) + ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal = 0 Then
                                strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                strExConstraints.Append(" = trunc(SYSDATE)")
                            End If
                        ElseIf Dsn_FiType = 3 Then
                            If iVal < 0 Then
                                strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" <= CURRENT_DATE")
                                strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" >= CURRENT_DATE - ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal > 0 Then
                                strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" >= CURRENT_DATE")
                                strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" <= CURRENT_DATE + ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal = 0 Then
                                strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                strExConstraints.Append(" = CURRENT_DATE")
                            End If
                        Else
                            If iVal < 0 Then
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal > 0 Then

                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                                strExConstraints.Append(System.Math.Abs(iVal))
                            ElseIf iVal = 0 Then
                                strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                strExConstraints.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                            End If

                        End If
                        ' Ends this EXISTS. Each date key that is present adds one independent
                        ' condition, and the conditions are ANDed together.
                        strExConstraints.Append(")")
                    End If
                ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "3000") <> 0 _
                  AndAlso String.Compare(p_oValues.Item("TYPETRANS").ToString(), "-4") <> 0 Then

                    ' Same three criteria as the MANDAT branch, written against MDTMASTER and its
                    ' MDTMASTERHST history table.
                    If String.Compare(p_oValues.Item("TYPETRANS").ToString(), "3001") = 0 _
                      OrElse String.Compare(p_oValues.Item("TYPETRANS").ToString(), "-3") = 0 Then
                        'Status des mandats
                        If Not p_oValues.Item("MDTES") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTES").ToString()) Then
                            strExConstraints.Append(" AND MDTMASTER.STATUS in(")
                            strExConstraints.Append(FormatNumberList(p_oValues.Item("MDTES")))
                            strExConstraints.Append(")")
                        End If

                        'Création des mandats
                        If Not p_oValues.Item("MDTEDATECREA") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTEDATECREA").ToString()) Then
                            ' Same signed-day rule; for iVal = 0 only mandates created today
                            ' match.
                            iVal = CType(p_oValues.Item("MDTEDATECREA"), Integer)
                            If Dsn_FiType = 2 Then
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND trunc(MDTMASTER.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" <= trunc(SYSDATE)")
                                    strExConstraints.Append(" AND trunc(MDTMASTER.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" >= trunc(SYSDATE) - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND trunc(MDTMASTER.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" >= trunc(SYSDATE)")
                                    strExConstraints.Append(" AND trunc(MDTMASTER.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" <= trunc(SYSDATE) + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND trunc(MDTMASTER.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" = trunc(SYSDATE)")
                                End If
                            ElseIf Dsn_FiType = 3 Then
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND cast(MDTMASTER.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" <= CURRENT_DATE")
                                    strExConstraints.Append(" AND cast(MDTMASTER.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" >= CURRENT_DATE - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND cast(MDTMASTER.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" >= CURRENT_DATE")
                                    strExConstraints.Append(" AND cast(MDTMASTER.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" <= CURRENT_DATE + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND cast(MDTMASTER.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" = CURRENT_DATE")
                                End If
                            Else
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTMASTER.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTMASTER.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTMASTER.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTMASTER.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTMASTER.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                End If
                            End If
                        End If

                        'Date de signature des mandats
                        If Not p_oValues.Item("MDTEDATES") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTEDATES").ToString()) Then
                            iVal = CType(p_oValues.Item("MDTEDATES"), Integer)


                            ' The history subquery correlates on MDTMASTER.IDMANDAT and
                            ' MDTMASTER.STATUS, mirroring the MANDATHST version above.
                            strExConstraints.Append(" AND EXISTS ( SELECT MDTEHST.IDMANDATHST FROM MDTMASTERHST MDTEHST WHERE MDTEHST.ID_ACTION <> 20 AND MDTEHST.IDMANDAT = MDTMASTER.IDMANDAT AND MDTEHST.STATUS = MDTMASTER.STATUS ")
                            If Dsn_FiType = 2 Then
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" <= trunc(SYSDATE)")
                                    strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" >= trunc(SYSDATE) - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" >= trunc(SYSDATE)")
                                    strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" <= trunc(SYSDATE) + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" = trunc(SYSDATE)")
                                End If
                            ElseIf Dsn_FiType = 3 Then
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" <= CURRENT_DATE")
                                    strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" >= CURRENT_DATE - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" >= CURRENT_DATE")
                                    strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" <= CURRENT_DATE + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" = CURRENT_DATE")
                                End If
                            Else
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then

                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                End If

                            End If
                            ' Closes the signature-date EXISTS.
                            strExConstraints.Append(")")
                        End If

                        'Date d'activation
                        If Not p_oValues.Item("MDTEAMD") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTEAMD").ToString()) Then
                            iVal = CType(p_oValues.Item("MDTEAMD"), Integer)

                            ' Activation date: history rows with ID_ACTION 1 or 2 and STATUS 0 or
                            ' 3 dated inside the window.
                            strExConstraints.Append(" AND EXISTS ( SELECT MDTEHST.IDMANDATHST FROM MDTMASTERHST MDTEHST WHERE MDTEHST.IDMANDAT = MDTMASTER.IDMANDAT AND MDTEHST.ID_ACTION IN (1,2) AND MDTEHST.STATUS IN (0,3)")
                            If Dsn_FiType = 2 Then
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" <= trunc(SYSDATE)")
                                    strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" >= trunc(SYSDATE) - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" >= trunc(SYSDATE)")
                                    strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" <= trunc(SYSDATE) + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                                    strExConstraints.Append(" = trunc(SYSDATE)")
                                End If
                            ElseIf Dsn_FiType = 3 Then
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" <= CURRENT_DATE")
                                    strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" >= CURRENT_DATE - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" >= CURRENT_DATE")
                                    strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" <= CURRENT_DATE + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                                    strExConstraints.Append(" = CURRENT_DATE")
                                End If
                            Else
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then

                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                                    strExConstraints.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                End If

                            End If
                            ' Closes the activation-date EXISTS.
                            strExConstraints.Append(")")
                        End If
                    ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "3002") <> 0 Then

                        'view_remdet.BATCH
                        If p_oValues.Item("IDBATCH") Is Nothing Then
                            ' When no IDBATCH key is sent, BATCH decides. A missing or empty
                            ' value, or MANUAL, keeps rows with no batch. ALL applies no batch
                            ' condition. Anything else is parsed as a list of batch numbers.
                            If p_oValues.Item("BATCH") Is Nothing OrElse String.IsNullOrEmpty(p_oValues.Item("BATCH").ToString()) _
                              OrElse String.Compare(p_oValues.Item("BATCH").ToString(), "MANUAL") = 0 Then
                                strExConstraints.Append(" AND VIR.IDBATCH IS NULL ")
                            Else
                                ' For BATCH = '12,15' the clause becomes ' AND VIR.IDBATCH in
                                ' (12,15)'.
                                If String.Compare(p_oValues.Item("BATCH").ToString(), "ALL") <> 0 Then

                                    strExConstraints.Append(" AND VIR.IDBATCH in (")
                                    strExConstraints.Append(FormatNumberList(p_oValues.Item("BATCH")))
                                    strExConstraints.Append(")")
                                End If
                            End If
                        Else
                            strExConstraints.Append(" AND VIR.IDBATCH = ")
                            ' An explicit IDBATCH takes priority over BATCH. After trimming it
                            ' must parse as a Long under the invariant culture; a blank or
                            ' non-numeric value throws.
                            strExConstraints.Append(Long.Parse(p_oValues.Item("IDBATCH").ToString().Trim(), System.Globalization.CultureInfo.InvariantCulture))
                        End If

                        'view_remdet.STATUS
                        If Not p_oValues.Item("expstatus") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("expstatus").ToString()) Then
                            ' expstatus limits VIR.STATUS to the listed values, after each one has
                            ' been parsed by FormatNumberList.
                            strExConstraints.Append(" AND VIR.STATUS in(")
                            strExConstraints.Append(FormatNumberList(p_oValues.Item("expstatus")))
                            strExConstraints.Append(")")
                        End If

                        'Date de creation
                        If Not p_oValues.Item("DATECREA") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("DATECREA").ToString()) Then
                            ' DATECREA filters on VIR.REC_DATE with the same signed window. For
                            ' iVal = -1 and Dsn_FiType 3 the text is ' AND cast(VIR.REC_DATE AS
                            ' DATE) <= CURRENT_DATE AND cast(VIR.REC_DATE AS DATE) >= CURRENT_DATE
                            ' - 1', which means yesterday or today.
                            iVal = CType(p_oValues.Item("DATECREA"), Integer)
                            ' The dialect choice again follows Dsn_FiType, exactly as for the
                            ' mandate dates.
                            If Dsn_FiType = 2 Then
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND trunc(VIR.REC_DATE) ")
                                    strExConstraints.Append(" <= trunc(SYSDATE)")
                                    strExConstraints.Append(" AND trunc(VIR.REC_DATE) ")
                                    strExConstraints.Append(" >= trunc(SYSDATE) - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND trunc(VIR.REC_DATE) ")
                                    strExConstraints.Append(" >= trunc(SYSDATE)")
                                    strExConstraints.Append(" AND trunc(VIR.REC_DATE) ")
                                    strExConstraints.Append(" <= trunc(SYSDATE) + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND trunc(VIR.REC_DATE) ")
                                    strExConstraints.Append(" = trunc(SYSDATE)")
                                End If
                            ElseIf Dsn_FiType = 3 Then
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND cast(VIR.REC_DATE AS DATE) ")
                                    strExConstraints.Append(" <= CURRENT_DATE")
                                    strExConstraints.Append(" AND cast(VIR.REC_DATE AS DATE) ")
                                    strExConstraints.Append(" >= CURRENT_DATE - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND cast(VIR.REC_DATE AS DATE) ")
                                    strExConstraints.Append(" >= CURRENT_DATE")
                                    strExConstraints.Append(" AND cast(VIR.REC_DATE AS DATE) ")
                                    strExConstraints.Append(" <= CURRENT_DATE + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND cast(VIR.REC_DATE AS DATE) ")
                                    strExConstraints.Append(" = CURRENT_DATE")
                                End If
                            Else
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(VIR.REC_DATE AS float)) AS datetime) ")
                                    strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(VIR.REC_DATE AS float)) AS datetime) ")
                                    strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(VIR.REC_DATE AS float)) AS datetime) ")
                                    strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(VIR.REC_DATE AS float)) AS datetime) ")
                                    strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then

                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(VIR.REC_DATE AS float)) AS datetime) ")
                                    strExConstraints.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                End If
                            End If
                        End If

                        'Date status
                        If Not p_oValues.Item("DATES") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("DATES").ToString()) Then
                            ' DATES tests when the current status was recorded, not when the row
                            ' was created.
                            iVal = CType(p_oValues.Item("DATES"), Integer)

                            ' The status table name comes from m_strStatusTab, which is
                            ' ORDERPAYSTATUS after a TYPETRANS of 7. The subquery matches rows
                            ' with the same IDTRSVIR whose STATUS equals the record's current
                            ' status.
                            strExConstraints.Append(" AND EXISTS ( SELECT STATUS_VIR.IDTRSVIR FROM " & m_strStatusTab & " STATUS_VIR WHERE STATUS_VIR.IDTRSVIR = VIR.IDTRSVIR AND STATUS_VIR.STATUS = VIR.STATUS ")
                            If Dsn_FiType = 2 Then
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND trunc(STATUS_VIR.STATUS_DATE) ")
                                    strExConstraints.Append(" <= trunc(SYSDATE)")
                                    strExConstraints.Append(" AND trunc(STATUS_VIR.STATUS_DATE) ")
                                    strExConstraints.Append(" >= trunc(SYSDATE) - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND trunc(STATUS_VIR.STATUS_DATE) ")
                                    strExConstraints.Append(" >= trunc(SYSDATE)")
                                    strExConstraints.Append(" AND trunc(STATUS_VIR.STATUS_DATE) ")
                                    strExConstraints.Append(" <= trunc(SYSDATE) + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND trunc(STATUS_VIR.STATUS_DATE) ")
                                    strExConstraints.Append(" = trunc(SYSDATE)")
                                End If
                            ElseIf Dsn_FiType = 3 Then
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND cast(STATUS_VIR.STATUS_DATE AS DATE) ")
                                    strExConstraints.Append(" <= CURRENT_DATE")
                                    strExConstraints.Append(" AND cast(STATUS_VIR.STATUS_DATE AS DATE) ")
                                    strExConstraints.Append(" >= CURRENT_DATE - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND cast(STATUS_VIR.STATUS_DATE AS DATE) ")
                                    strExConstraints.Append(" >= CURRENT_DATE")
                                    strExConstraints.Append(" AND cast(STATUS_VIR.STATUS_DATE AS DATE) ")
                                    strExConstraints.Append(" <= CURRENT_DATE + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND cast(STATUS_VIR.STATUS_DATE AS DATE) ")
                                    strExConstraints.Append(" = CURRENT_DATE")
                                End If
                            Else
                                If iVal < 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(STATUS_VIR.STATUS_DATE AS float)) AS datetime) ")
                                    strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(STATUS_VIR.STATUS_DATE AS float)) AS datetime) ")
                                    strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal > 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(STATUS_VIR.STATUS_DATE AS float)) AS datetime) ")
                                    strExConstraints.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(STATUS_VIR.STATUS_DATE AS float)) AS datetime) ")
                                    strExConstraints.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                                    strExConstraints.Append(System.Math.Abs(iVal))
                                ElseIf iVal = 0 Then
                                    strExConstraints.Append(" AND CAST(FLOOR(CAST(STATUS_VIR.STATUS_DATE AS float)) AS datetime) ")
                                    strExConstraints.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                                End If
                            End If
                            ' Closes the status-date EXISTS.
                            strExConstraints.Append(")")

                        End If

                    End If

                End If

            End If

            'Run extraction request
            m_RunRequest(streamWriter, strExConstraints.ToString, strExColumns.ToString, strExRequest.ToString, exFieldTable, oExDbCommand, p_oValues)


            ' The transaction is rolled back, not committed, so anything done through this
            ' connection during the export is discarded. This runs only after m_RunRequest has
            ' returned.
            oExDbConnection.RollbackTrans()

            'Write Xml EOF
            streamWriter.Write("</data>")

            ' On success the command reference is dropped and the connection closed here;
            ' FreeDbContext is used only on the error path.
            oExDbCommand = Nothing
            oExDbConnection.Close()
            oExDbConnection = Nothing

            ' Close flushes buffered text, so the trailing </data> reaches the file. Dispose after
            ' Close has no further effect on a StreamWriter.
            streamWriter.Close()
            streamWriter.Dispose()
            streamWriter = Nothing

        Catch ex As Exception
            ' FreeDbContext is given a Nothing recordset, since this method opens none, together
            ' with the command, the connection and the transaction level. That level is 0 if
            ' BeginTrans was never reached.
            Dim Rs As ADODB.Recordset = Nothing
            Me.FreeDbContext(Rs, oExDbCommand, oExDbConnection, lngTrans)
            ' The writer is closed on failure as well; whatever was written so far stays in the
            ' file without the closing tags.
            If Not streamWriter Is Nothing Then
                streamWriter.Close()
                streamWriter.Dispose()
                streamWriter = Nothing
            End If
            ' While WriteStackTrace is False, the error text also carries the stack trace wrapped
            ' in <!-- -->. The flag is then set, so later errors report only '[9000]' and the
            ' message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                Me.RaiseComException("[9000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Me.RaiseComException("[9000]" & ex.Message)
            End If
        Finally
            ' Runs on both paths and drops the builders and tables; the writer and the connection
            ' are handled separately above.
            exConstraintsTable = Nothing
            strExRequest = Nothing
            strExColumns = Nothing
            strExConstraints = Nothing
            exFieldTable = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Turns a value such as ' 1, 20 ,3' into '1,20,3' by trimming each item and parsing it as a
    ''' Long under the invariant culture. The result is rebuilt from the parsed numbers, not copied
    ''' from the input. An empty item, as after a trailing comma, or any non-numeric item makes
    ''' Long.Parse throw.
    ''' </summary>
    Private Shared Function FormatNumberList(ByVal p_oValue As Object) As String
        Dim sbList As New StringBuilder()
        For Each strItem As String In p_oValue.ToString().Split(","c)
            ' A comma goes before every item except the first, so the output has no leading or
            ' trailing separator.
            If sbList.Length > 0 Then sbList.Append(",")
            sbList.Append(Long.Parse(strItem.Trim(), System.Globalization.CultureInfo.InvariantCulture))
        Next
        Return sbList.ToString()
    End Function


End Class
