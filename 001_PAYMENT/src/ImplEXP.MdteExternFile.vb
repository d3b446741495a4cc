' Supports payment export work with three helpers: a check of whether a payment profile lets one
' transaction type be grouped, a lookup of the flow code for a transaction category, and a writer
' that dumps mandate rows from the database into a text file in one of two layouts. The first two
' read and fill the dictionaries m_HashProfil and m_HashTransco, so a repeated key skips the
' database or the transcoding library. m_IsPossibleExp runs on a Command the caller owns and
' opened, while ImplGenMdteExternFile opens and frees its own connection. All three report
' failures through RaiseComException with a numeric prefix and share the WriteStackTrace flag.
Imports System.IO

Imports ADODB

Imports Sage.Eb.Sync.Data

Imports COMMONPAY


Imports System.Text

Partial Public Class ImplEXP
    Inherits BASE

#Region "Attributes"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Decides whether transactions of one type may be grouped under a payment profile. All three
    ''' profile flags (same account, same date, same currency) must read exactly "YES", compared
    ''' case-sensitively. The result is cached per profile id and transaction type in m_HashProfil.
    ''' </summary>
    Private Function m_IsPossibleExp(p_strTypeTrans As String, p_strIdProfil As String, ByRef p_oCmd As Command) As Boolean

        Dim SQLQuery As Text.StringBuilder = Nothing

        Dim rs As Recordset = Nothing

        Dim l_strVtsamedebitedaccount As String = Nothing

        Dim l_strVtsameexecutiondate As String = Nothing

        Dim l_strVtsamecurrency As String = Nothing

        Dim l_lngIdProfil As Long = 0

        ' Example: profile "12" with transaction type "3" gives the key "12|3".
        Dim l_strCacheKey As String = p_strIdProfil & "|" & p_strTypeTrans

        ' Starts False so that a cached "NO" and every path that does not reach a "YES" return
        ' False.
        m_IsPossibleExp = False

        Try

            ' The cache key is the profile id together with the transaction type, so each type
            ' keeps its own answer. A cached "NO" returns False without a new query.
            If m_HashProfil.ContainsKey(l_strCacheKey) = True Then

                If String.Compare(m_HashProfil.Item(l_strCacheKey).ToString(), "YES") = 0 Then

                    m_IsPossibleExp = True

                    Exit Try

                End If

            Else

                ' Parsing to Long first means only a number, written back with invariant culture,
                ' goes into the SQL text; "0042" becomes 42, while "12a" or an empty id stops
                ' here.
                If Not Long.TryParse(p_strIdProfil, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, l_lngIdProfil) Then

                    RaiseComException("Profil Unknown")

                End If

                SQLQuery = New System.Text.StringBuilder("", 1024)

                SQLQuery.Append(" SELECT PROFIL_PAY.PROFORMNAME FROM PROFIL_PAY WHERE PROFIL_PAY.IDPROFIL =")

                SQLQuery.Append(l_lngIdProfil.ToString(Globalization.CultureInfo.InvariantCulture))

                p_oCmd.CommandText = SQLQuery.ToString

                ' Runs on the caller's Command as given, so its connection must already be open
                ' and usable.
                rs = p_oCmd.Execute()

                ' Only the first row is read; PROFORMNAME names the settings section given to
                ' GetValueProfilEx, with "NO" passed as the default for every setting.
                If Not rs.EOF = True Then

                    ' Types "1" to "5" read the same three settings under their own prefixes (Vt,
                    ' Vd, Vi, Vc, chq); the match is on exact text, so "01" or " 1" is not type 1.
                    If String.Compare(p_strTypeTrans, "1") = 0 Then

                        l_strVtsamedebitedaccount = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Vtsamedebitedaccount", "NO")

                        l_strVtsameexecutiondate = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Vtsameexecutiondate", "NO")

                        l_strVtsamecurrency = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Vtsamecurrency", "NO")

                    ElseIf String.Compare(p_strTypeTrans, "2") = 0 Then

                        l_strVtsamedebitedaccount = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Vdsamedebitedaccount", "NO")

                        l_strVtsameexecutiondate = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Vdsameexecutiondate", "NO")

                        l_strVtsamecurrency = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Vdsamecurrency", "NO")

                    ElseIf String.Compare(p_strTypeTrans, "3") = 0 Then

                        l_strVtsamedebitedaccount = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Visamedebitedaccount", "NO")

                        l_strVtsameexecutiondate = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Visameexecutiondate", "NO")

                        l_strVtsamecurrency = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Visamecurrency", "NO")

                    ElseIf String.Compare(p_strTypeTrans, "4") = 0 Then

                        l_strVtsamedebitedaccount = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Vcsamedebitedaccount", "NO")

                        l_strVtsameexecutiondate = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Vcsameexecutiondate", "NO")

                        l_strVtsamecurrency = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "Vcsamecurrency", "NO")

                    ElseIf String.Compare(p_strTypeTrans, "5") = 0 Then

                        l_strVtsamedebitedaccount = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "chqsamedebitedaccount", "NO")

                        l_strVtsameexecutiondate = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "chqsameexecutiondate", "NO")

                        l_strVtsamecurrency = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "chqsamecurrency", "NO")

                    ElseIf String.Compare(p_strTypeTrans, "6") = 0 Then

                        ' Type 6 reads credited account and maturity date in place of debited
                        ' account and execution date, but fills the same three variables so the
                        ' test below is unchanged.
                        l_strVtsamedebitedaccount = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "prsamecreditedaccount", "NO")

                        l_strVtsameexecutiondate = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "prsamematuritydate", "NO")

                        l_strVtsamecurrency = GetValueProfilEx(Service_Name, Dsn_App, rs.Fields("PROFORMNAME").Value.ToString, "prsamecurrency", "NO")

                    Else

                        ' An unknown type is not cached, so a later call with the same key queries
                        ' the profile again.
                        RaiseComException("Transaction Type Unknown")

                    End If

                    ' Case-sensitive on each flag: "yes" or "Yes" fails the test; for example YES,
                    ' YES, NO caches "NO" and returns False.
                    If String.Compare(l_strVtsamedebitedaccount, "YES") = 0 AndAlso String.Compare(l_strVtsameexecutiondate, "YES") = 0 AndAlso String.Compare(l_strVtsamecurrency, "YES") = 0 Then

                        ' Add is reached only when the key was absent at the top, so no duplicate
                        ' key is added within one call.
                        m_HashProfil.Add(l_strCacheKey, "YES")

                        m_IsPossibleExp = True

                        Exit Try

                    Else

                        m_HashProfil.Add(l_strCacheKey, "NO")

                    End If

                Else

                    ' A profile id with no row in PROFIL_PAY is not cached either.
                    RaiseComException("Profil Unknown")

                End If

            End If

        Catch l_Excp As Exception

            ' WriteStackTrace is shared with the other methods here: the first failure adds the
            ' stack trace inside an <!-- --> block, later ones carry only the message.
            If WriteStackTrace = False Then

                WriteStackTrace = True

                RaiseComException("[9016]" & l_Excp.Message & "<!--" & l_Excp.StackTrace & "-->")

            Else

                RaiseComException("[9016]" & l_Excp.Message)

            End If

        Finally

            ' Only the recordset is freed; the Command and its connection stay with the caller.
            FreeDbContext(rs, Nothing, Nothing, 0)

            SQLQuery = Nothing
            l_strVtsamedebitedaccount = Nothing
            l_strVtsameexecutiondate = Nothing
            l_strVtsamecurrency = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns through p_strCodeFlux the flow code for a transaction category, translated with the
    ''' CATTRNFLUX table of the transcoding library and cached in m_HashTransco by category id, so
    ''' the library is asked at most once per id.
    ''' </summary>
    Private Sub GetTranscoValue(ByRef p_strCodeFlux As String, p_strIdCat As String)

        Dim oTrans As TranscodageLib.CTranscodage = Nothing

        Try

            If m_HashTransco.ContainsKey(p_strIdCat) Then

                p_strCodeFlux = m_HashTransco(p_strIdCat).ToString()

            Else

                oTrans = New TranscodageLib.CTranscodage()

                p_strCodeFlux = oTrans.translate("CATTRNFLUX", p_strIdCat)

                m_HashTransco.Add(p_strIdCat, p_strCodeFlux)

            End If

            ' Checked after both branches, so an empty translation that was cached fails on every
            ' later call with that id, just as it did the first time.
            If String.IsNullOrEmpty(p_strCodeFlux) Then

                RaiseComException("Translation of Transaction category (" & p_strIdCat & ") not found. Please check your transcodage table.")

            End If

        Catch l_Excp As Exception

            ' Failures here get the [9015] prefix and follow the same shared WriteStackTrace rule.
            If WriteStackTrace = False Then

                WriteStackTrace = True

                RaiseComException("[9015]" & l_Excp.Message & "<!--" & l_Excp.StackTrace & "-->")

            Else

                RaiseComException("[9015]" & l_Excp.Message)

            End If

        Finally

            oTrans = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Writes every row matched by the built query to p_strExternFile, one line per row, in the
    ''' layout picked by the FORMAT item of p_oValues: "4" is fixed width, "5" is semicolon
    ''' separated. FORMAT and TYPE are read with ToString, so both items must be present.
    ''' </summary>
    Public Sub ImplGenMdteExternFile(p_strExternFile As String, ByRef p_oValues As REQUESTDATA)

        Dim cn As Connection = New Connection()

        Dim cmd As Command = New Command()

        Dim SQLQuery As Text.StringBuilder = New Text.StringBuilder("", 1024)

        Dim SQLConstraint As Text.StringBuilder = New Text.StringBuilder("", 2048)

        Dim SQLSelect As Text.StringBuilder = New Text.StringBuilder("", 4096)

        Dim rs As Recordset = Nothing

        Dim strTable As String = Nothing

        Dim l_sSQLWhere As String = Nothing

        Dim writer As StreamWriter = Nothing

        Try

            ' Fills the column list, table name and base WHERE text for this format and type; they
            ' are only joined into one statement below.
            m_GetSqlElmntForMdteExternFile(SQLQuery, p_oValues.Item("FORMAT").ToString, p_oValues.Item("TYPE").ToString, strTable, l_sSQLWhere)

            m_GetMdteConstraint(SQLConstraint, p_oValues)

            SQLSelect.Append("SELECT ")

            SQLSelect.Append(SQLQuery.ToString)

            SQLSelect.Append(" FROM ")

            SQLSelect.Append(strTable)

            SQLSelect.Append(" WHERE ")

            SQLSelect.Append(l_sSQLWhere)

            ' The constraint goes straight after the base WHERE text with no separator added, so
            ' it must bring its own leading space and connector, or be empty.
            SQLSelect.Append(SQLConstraint.ToString)

            ' Client-side cursor on the Dsn_Fi database; InitConnection runs on the open
            ' connection before the command is bound to it.
            cn.CursorLocation = CursorLocationEnum.adUseClient

            cn.Open(Dsn_Fi)

            InitConnection(cn)

            cmd.ActiveConnection = cn

            cmd.CommandText = SQLSelect.ToString

            rs = cmd.Execute()

            ' CreateText replaces any existing file and writes UTF-8; it runs only after the query
            ' returned, so a failing query leaves an old file as it was.
            writer = File.CreateText(p_strExternFile)

            ' A FORMAT other than "4" or "5" still walks every row but writes nothing, which
            ' leaves an empty file.
            While Not rs.EOF = True

                'select format
                If String.Compare(p_oValues.Item("FORMAT").ToString, "4") = 0 Then

                    ' Negative alignments left-align and pad with spaces but never cut a longer
                    ' value, so an over-long field shifts the rest of the line. Only PAYEUR is
                    ' cut, to 10 characters: "ABCDEFGHIJKL" becomes "ABCDEFGHIJ". RECURRENCE is
                    ' inverted, "0" writing "1" and any other value "0". DATE_SIGN is written as
                    ' eight digits, day first, with no separators. The last-but-two and
                    ' last-but-one fields fall back to REFERENCE and IDCREAN when REFHST or ICSHST
                    ' is null.
                    writer.WriteLine("{0,-1}{1,-9}{2,-8}{3,-35}{4,-2}{5,-2}{6,-3}{7,-28}{8,-10}{9,-35}{10,-1}{11,-8}{12,-35}{13,-35}{14,-35}{15,-35}",
                                     New Object() {"1",
                                                   "",
                                                   If(rs.Fields("PAYE").Value Is System.DBNull.Value,
                                                      "",
                                                      rs.Fields("PAYE").Value.ToString()
                                                      ),
                                                   If(rs.Fields("REFERENCE").Value Is System.DBNull.Value,
                                                      "",
                                                      rs.Fields("REFERENCE").Value.ToString()
                                                      ),
                                                   If(rs.Fields("COUNTRY").Value Is System.DBNull.Value,
                                                      "",
                                                      rs.Fields("COUNTRY").Value.ToString()
                                                      ),
                                                   If(rs.Fields("KEYCTRL").Value Is System.DBNull.Value,
                                                      "",
                                                      rs.Fields("KEYCTRL").Value.ToString()
                                                      ),
                                                   If(rs.Fields("CODE").Value Is System.DBNull.Value,
                                                      "",
                                                      rs.Fields("CODE").Value.ToString()
                                                       ),
                                                   If(rs.Fields("IDCREAN").Value Is System.DBNull.Value,
                                                      "",
                                                      rs.Fields("IDCREAN").Value.ToString()),
                                                   If(rs.Fields("PAYEUR").Value Is System.DBNull.Value,
                                                      "",
                                                      rs.Fields("PAYEUR").Value.ToString().Substring(0, Math.Min(10, rs.Fields("PAYEUR").Value.ToString.Length))),
                                                   If(rs.Fields("PAYEUR_IBANACCT").Value Is System.DBNull.Value,
                                                      "",
                                                      rs.Fields("PAYEUR_IBANACCT").Value.ToString()),
                                                  If(rs.Fields("RECURRENCE").Value Is System.DBNull.Value,
                                                      "",
                                                      If(String.Compare(rs.Fields("RECURRENCE").Value.ToString(), "0") = 0,
                                                         "1",
                                                         "0"
                                                         )
                                                      ),
                                                  If(rs.Fields("DATE_SIGN").Value Is System.DBNull.Value,
                                                      "",
                                                      CDate(rs.Fields("DATE_SIGN").Value).ToString("ddMMyyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                                                      ),
                                                   "",
                                                   If(rs.Fields("REFHST").Value Is System.DBNull.Value,
                                                      If(rs.Fields("REFERENCE").Value Is System.DBNull.Value,
                                                          "",
                                                          rs.Fields("REFERENCE").Value.ToString()),
                                                      rs.Fields("REFHST").Value.ToString()
                                                      ),
                                                     If(rs.Fields("ICSHST").Value Is System.DBNull.Value,
                                                      If(rs.Fields("IDCREAN").Value Is System.DBNull.Value,
                                                          "",
                                                          rs.Fields("IDCREAN").Value.ToString()),
                                                      rs.Fields("ICSHST").Value.ToString()
                                                      ),
                                                      If(rs.Fields("IDMANDAT").Value Is System.DBNull.Value,
                                                      "",
                                                      rs.Fields("IDMANDAT").Value.ToString()
                                                      )
                                                  }
                                     )

                ElseIf String.Compare(p_oValues.Item("FORMAT").ToString, "5") = 0 Then

                    ' Each value is padded to its width before its semicolon, so fields carry
                    ' trailing spaces. Null values become empty strings. STATUS writes "1" only
                    ' when it converts to 1, otherwise "0", and a non-numeric STATUS fails the
                    ' whole export. Both uses of DATE_SIGN write dd/MM/yyyy under invariant
                    ' culture, so the separator is always "/".
                    writer.WriteLine("{0,-128};{1,-128};{2,-10};{3,-128};{4,-128};{5,-128};{6,-128};{7,-128};{8,-128};{9,-1};{10,-1};{11,-128};{12,-128};{13,-128};{14,-128};{15,-34};{16,-3};{17,-128};{18,-13};{19,-128};{19,-11}",
                   New Object() {
                        If(rs.Fields("REFERENCE").Value Is DBNull.Value,
                        "",
                        rs.Fields("REFERENCE").Value.ToString),
                        If(rs.Fields("CNT_NUM_ID").Value Is DBNull.Value,
                        "",
                        rs.Fields("CNT_NUM_ID").Value.ToString),
                        If(rs.Fields("DATE_SIGN").Value Is DBNull.Value,
                        "",
                        CDate(rs.Fields("DATE_SIGN").Value).ToString("dd/MM/yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo)),
                        If(rs.Fields("DATE_SIGN_WHERE").Value Is DBNull.Value,
                        "",
                        rs.Fields("DATE_SIGN_WHERE").Value.ToString),
                        If(rs.Fields("PAYEUR").Value Is DBNull.Value,
                        "",
                        rs.Fields("PAYEUR").Value.ToString()),
                       "",
                       "",
                       If(rs.Fields("PAYE").Value Is DBNull.Value,
                          "",
                          rs.Fields("PAYE").Value.ToString
                        ),
                        "",
                        If(rs.Fields("STATUS").Value Is DBNull.Value,
                        "",
                        If(CInt(rs.Fields("STATUS").Value) = 1, "1", "0")),
                        If(rs.Fields("RECURRENCE").Value Is DBNull.Value,
                        "",
                        rs.Fields("RECURRENCE").Value.ToString),
                        If(rs.Fields("DATE_SIGN").Value Is DBNull.Value,
                        "",
                        CDate(rs.Fields("DATE_SIGN").Value).ToString("dd/MM/yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo)),
                        "",
                        If(rs.Fields("CNT_DESC").Value Is DBNull.Value,
                        "",
                        rs.Fields("CNT_DESC").Value.ToString),
                        "",
                        If(rs.Fields("PAYEUR_IBANACCT").Value Is DBNull.Value,
                        "",
                        rs.Fields("PAYEUR_IBANACCT").Value.ToString),
                        If(rs.Fields("DEVISE_ACCT").Value Is DBNull.Value,
                        "",
                        rs.Fields("DEVISE_ACCT").Value.ToString),
                        If(rs.Fields("REFHST").Value Is DBNull.Value,
                        "",
                        rs.Fields("REFHST").Value.ToString),
                        "",
                        "",
                        ""})
                End If

                ' Without MoveNext the loop would never reach EOF.
                rs.MoveNext()

            End While

        Catch l_Excp As Exception

            ' Failures here get the [9018] prefix; because Finally closes the writer, rows written
            ' before a failure stay in the file.
            If WriteStackTrace = False Then

                WriteStackTrace = True

                RaiseComException("[9018]" & l_Excp.Message & "<!--" & l_Excp.StackTrace & "-->")

            Else

                RaiseComException("[9018]" & l_Excp.Message)

            End If

        Finally

            ' Frees the recordset, command and connection opened above, unlike m_IsPossibleExp,
            ' which frees only its recordset.
            FreeDbContext(rs, cmd, cn, 0)

            ' writer is still Nothing when the failure came before CreateText, so this check
            ' avoids closing an unopened writer.
            If writer IsNot Nothing Then

                writer.Close()

                writer.Dispose()

                writer = Nothing

            End If

            SQLQuery = Nothing

            SQLSelect = Nothing

            SQLConstraint = Nothing

            SQLQuery = Nothing

            strTable = Nothing

            l_sSQLWhere = Nothing

        End Try

    End Sub

#End Region

End Class
