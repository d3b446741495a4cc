' Answers three rule queries for the current entity against the database named by Dsn_Fi. It
' checks whether payment schedules exist and whether recurring-transfer models exist. It also
' finds which transfer type codes the current user may use for a set of function names. Each
' public method opens its own client-cursor ADO connection, runs one query through a command
' prepared by InitCommand and InitConnection, and closes everything on success. On any exception
' it frees the objects with FreeDbContext and raises a COM error tagged with its own code.
' Entity_Name, and for the type lookup User_Name, are placed into the SQL text, so they must be
' set beforehand.
Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports ADODB

Public Class ImplRULES
    Inherits BASE

    ''' <summary>
    ''' Vérifier existence d'échéanciers
    ''' </summary>
    ''' <param name="p_strVirType">
    ''' Type de virement à vérifier
    ''' </param>
    ''' <returns>
    ''' vrai: existe
    ''' faux:  sinon
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    Public Function ImplExistSeries(ByVal p_strVirType As String) As Boolean

        Dim strRqt As New StringBuilder("", 1024)
        Dim bln_Result As Boolean = False
        Dim l_Cnx As New ADODB.Connection
        Dim l_Cmd As New ADODB.Command
        Dim l_Rs As ADODB.Recordset = Nothing

        ImplExistSeries = False
        Try
            ' The command is set up first and is bound to the connection only once that connection
            ' is open and initialised.
            Call InitCommand(l_Cmd, True)

            'Ouverture de la DB
            l_Cnx.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' The cursor location is set before Open so recordsets returned on this connection use
            ' client-side cursors.
            l_Cnx.Open(Dsn_Fi)
            Call InitConnection(l_Cnx)

            l_Cmd.ActiveConnection = l_Cnx

            ' The entity name is embedded as a literal with its single quotes doubled, so a name
            ' such as O'Neil stays inside one SQL string.
            strRqt.Append("SELECT COUNT(*) NUMELMNT FROM AP WHERE VPNAME='")
            strRqt.Append(Replace(Entity_Name, "'", "''"))
            strRqt.Append("'")

            ' '*' means every type and adds no filter; any other value must parse as a Long or
            ' Long.Parse throws into the Catch as error 19000, and a Nothing argument also fails
            ' there.
            If String.Compare(p_strVirType, "*") <> 0 Then

                strRqt.Append(" AND DATATYPE =")
                strRqt.Append(Long.Parse(p_strVirType))

            End If

            l_Cmd.CommandText() = strRqt.ToString()
            l_Rs = l_Cmd.Execute()

            ' COUNT(*) returns a single row; the result turns true only when that count is above
            ' zero.
            If l_Rs.EOF = False Then
                If CLng(l_Rs.Fields("NUMELMNT").Value) > 0 Then
                    'existe
                    bln_Result = True
                End If
            End If

            l_Rs.Close()
            l_Rs = Nothing
            l_Cmd = Nothing

            l_Cnx.Close()
            l_Cnx = Nothing

            ImplExistSeries = bln_Result

            Exit Function

        Catch l_Err As Exception

            ' The first failure includes the stack trace inside an HTML comment marker and sets
            ' WriteStackTrace; once it is set, later failures report only the message.
            Call FreeDbContext(l_Rs, l_Cmd, l_Cnx, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[19000]" & l_Err.Message & "<!--" & l_Err.StackTrace & "-->")
            Else
                RaiseComException("[19000]" & l_Err.Message)
            End If
            Exit Function

        Finally

            ' Runs on the Exit Function path as well as after the Catch.
            strRqt = Nothing

        End Try

    End Function

    Public Function ImplGetVirTypeByFunc(ByVal p_strFunc As String) As String
        Dim strRqt As New StringBuilder("", 1024)
        Dim strRes As New StringBuilder("", 64)
        Dim l_Cnx As New ADODB.Connection
        Dim l_Cmd As New ADODB.Command
        Dim l_Rs As ADODB.Recordset = Nothing

        ' Stays empty when no row yields a type code.
        ImplGetVirTypeByFunc = ""
        Try
            Call InitCommand(l_Cmd, True)

            'Ouverture de la DB
            l_Cnx.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_Cnx.Open(Dsn_Fi)
            Call InitConnection(l_Cnx)

            l_Cmd.ActiveConnection = l_Cnx

            strRqt.Append("select distinct ")
            strRqt.Append(" CASE ")
            ' CASE branches are tested in order and the first match wins: SAISOPFR and REPOPTFR
            ' contain 'OP' but are forced to NULL first, and a name containing both 'VDOM' and
            ' 'OP' maps to '2', not '7'.
            strRqt.Append(" WHEN FNTRSW.FNNAME LIKE 'SAISOPFR' OR FNTRSW.FNNAME LIKE 'REPOPTFR' THEN NULL")
            strRqt.Append(" WHEN FNTRSW.FNNAME LIKE '%CPCP%' THEN '1'")
            strRqt.Append(" WHEN FNTRSW.FNNAME LIKE '%VDOM%' THEN '2'")
            strRqt.Append(" WHEN FNTRSW.FNNAME LIKE '%VINT%' THEN '3'")
            strRqt.Append(" WHEN FNTRSW.FNNAME LIKE '%VCOM%' THEN '4'")
            strRqt.Append(" WHEN FNTRSW.FNNAME LIKE '%CHQ%' THEN '5'")
            strRqt.Append(" WHEN FNTRSW.FNNAME LIKE '%PREL%' THEN '6'")
            strRqt.Append(" WHEN FNTRSW.FNNAME LIKE '%OP%' OR FNTRSW.FNNAME LIKE '%ORPAY%' THEN '7'")
            strRqt.Append(" ELSE NULL")
            strRqt.Append(" END AS VIRTYPE ")
            strRqt.Append(" FROM FNTRSW, GRPFN")
            strRqt.Append(" WHERE ")
            strRqt.Append(" FNTRSW.IDGRPFN = GRPFN.IDGRPFN")
            ' When a function list is given, each item becomes a positional ? placeholder, with a
            ' parameter appended in the same order so the n-th placeholder receives the n-th item.
            If String.IsNullOrEmpty(p_strFunc) = False Then
                strRqt.Append(" AND FNTRSW.FNNAME in (")
                Dim blnFirst As Boolean = True
                For Each strFn As String In SplitSqlList(p_strFunc)
                    If Not blnFirst Then
                        strRqt.Append(",")
                    End If
                    strRqt.Append("?")
                    blnFirst = False
                    ' The size is at least 1, so an empty item, for example one from a trailing
                    ' comma, still gets a positive parameter length.
                    l_Cmd.Parameters.Append(l_Cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, strFn.Length), strFn))
                Next
                strRqt.Append(")")
            End If

            strRqt.Append(" AND GRPFN.VXNAMEWEB = 'PAYEFR'")
            ' Keeps only functions granted to the current user through a profile of the current
            ' entity; both names go in as literals with doubled quotes.
            strRqt.Append(" AND FNTRSW.FNNAME IN (SELECT FNNAME FROM PRF,PRF_FN,PRU WHERE VPNAME = '")
            strRqt.Append(Replace(Entity_Name, "'", "''"))
            strRqt.Append("' AND PRU.VUNAME = '")
            strRqt.Append(Replace(User_Name, "'", "''"))
            strRqt.Append("' AND PRF.IDPRF = PRU.IDPRF AND PRF.IDPRF = PRF_FN.IDPRF AND PRF_FN.VXNAME = 'PAYEFR')")
            ' Repeats the CASE patterns so only names that map to a type, or to the two
            ' forced-NULL names, are returned.
            strRqt.Append(" AND (")
            strRqt.Append(" FNTRSW.FNNAME LIKE '%CPCP%' OR FNTRSW.FNNAME LIKE '%VDOM%'")
            strRqt.Append(" OR FNTRSW.FNNAME LIKE '%VINT%' OR FNTRSW.FNNAME LIKE '%VCOM%'")
            strRqt.Append(" OR FNTRSW.FNNAME LIKE '%CHQ%' OR FNTRSW.FNNAME LIKE '%PREL%'")
            strRqt.Append(" OR FNTRSW.FNNAME LIKE '%OP%' OR FNTRSW.FNNAME LIKE '%ORPAY%'")
            ' Codes are single characters, so the text sort matches numeric order: rows '7', '1'
            ' and '3' come back as '1', '3', '7'.
            strRqt.Append(" ) ORDER BY VIRTYPE ASC")

            l_Cmd.CommandText() = strRqt.ToString()
            l_Rs = l_Cmd.Execute()

            ' NULL codes are skipped and the rest are joined with commas, so rows NULL, '1' and
            ' '3' give "1,3"; DISTINCT keeps codes from repeating.
            While l_Rs.EOF = False
                If IsDBNull(l_Rs.Fields("VIRTYPE").Value) Then
                ElseIf strRes.Length = 0 Then
                    strRes.Append(l_Rs.Fields("VIRTYPE").Value)
                Else
                    strRes.Append(",")
                    strRes.Append(l_Rs.Fields("VIRTYPE").Value)
                End If

                l_Rs.MoveNext()
            End While

            l_Rs.Close()
            l_Rs = Nothing
            l_Cmd = Nothing

            l_Cnx.Close()
            l_Cnx = Nothing

            ImplGetVirTypeByFunc = strRes.ToString

            Exit Function

        Catch l_Err As Exception

            Call FreeDbContext(l_Rs, l_Cmd, l_Cnx, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[19001]" & l_Err.Message & "<!--" & l_Err.StackTrace & "-->")
            Else
                RaiseComException("[19001]" & l_Err.Message)
            End If
            Exit Function

        Finally

            strRqt = Nothing
            strRes = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Splits a comma-separated list whose items may be wrapped in single quotes. Quotes are
    ''' removed, a doubled quote inside a quoted item becomes one quote, and whitespace is dropped
    ''' outside quotes but kept inside them. For "'A', 'B''C' ,D" the result is A, B'C and D. An
    ''' empty input gives one empty item, and a Nothing input throws at Length.
    ''' </summary>
    Private Shared Function SplitSqlList(ByVal p_strList As String) As List(Of String)
        Dim lst As New List(Of String)
        Dim sb As New StringBuilder()
        Dim blnQuoted As Boolean = False
        Dim i As Integer = 0
        While i < p_strList.Length
            Dim c As Char = p_strList(i)
            If c = "'"c Then
                ' Inside a quoted item, two quotes in a row emit one quote and skip the second;
                ' otherwise a quote only opens or closes quoting.
                If blnQuoted AndAlso i + 1 < p_strList.Length AndAlso p_strList(i + 1) = "'"c Then
                    sb.Append(c)
                    i += 1
                Else
                    blnQuoted = Not blnQuoted
                End If
            ElseIf c = ","c AndAlso Not blnQuoted Then
                lst.Add(sb.ToString())
                sb.Clear()
            ElseIf blnQuoted OrElse Not Char.IsWhiteSpace(c) Then
                sb.Append(c)
            End If
            i += 1
        End While
        ' Adds the last item, which has no trailing comma; a trailing comma therefore yields an
        ' empty final item.
        lst.Add(sb.ToString())
        Return lst
    End Function

    ''' <summary>
    ''' Vérifier existence modèle
    ''' </summary>
    ''' <param name="p_strVirType">
    ''' Type de virement à vérifier
    ''' </param>
    ''' <returns>
    ''' vrai: existe
    ''' faux:  sinon
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    Public Function ImplExistRecur(ByVal p_strVirType As String) As Boolean

        Dim strRqt As New StringBuilder("", 1024)
        Dim bln_Result As Boolean = False
        Dim l_Cnx As New ADODB.Connection
        Dim l_Cmd As New ADODB.Command
        Dim l_Rs As ADODB.Recordset = Nothing

        ImplExistRecur = False
        Try
            Call InitCommand(l_Cmd, True)

            'Ouverture de la DB
            l_Cnx.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_Cnx.Open(Dsn_Fi)
            Call InitConnection(l_Cnx)

            l_Cmd.ActiveConnection = l_Cnx

            ' Same count check as ImplExistSeries, but against VIR_RECCUR filtered on VIR_TYPE,
            ' raising error 19002 on failure.
            strRqt.Append("SELECT COUNT(*) NUMELMNT FROM VIR_RECCUR WHERE VPNAME='")
            strRqt.Append(Replace(Entity_Name, "'", "''"))
            strRqt.Append("'")

            ' As above, '*' skips the type filter and non-numeric text throws into the Catch.
            If String.Compare(p_strVirType, "*") <> 0 Then

                strRqt.Append(" AND VIR_TYPE =")
                strRqt.Append(Long.Parse(p_strVirType))

            End If

            l_Cmd.CommandText() = strRqt.ToString()
            l_Rs = l_Cmd.Execute()

            If l_Rs.EOF = False Then
                If CLng(l_Rs.Fields("NUMELMNT").Value) > 0 Then
                    'existe
                    bln_Result = True
                End If
            End If

            l_Rs.Close()
            l_Rs = Nothing
            l_Cmd = Nothing

            l_Cnx.Close()
            l_Cnx = Nothing

            ImplExistRecur = bln_Result

            Exit Function

        Catch l_Err As Exception

            Call FreeDbContext(l_Rs, l_Cmd, l_Cnx, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[19002]" & l_Err.Message & "<!--" & l_Err.StackTrace & "-->")
            Else
                RaiseComException("[19002]" & l_Err.Message)
            End If
            Exit Function

        Finally

            strRqt = Nothing

        End Try

    End Function
End Class
