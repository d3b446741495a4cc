' Checks a remittance batch held in VIR_TMP against rules read from a client processing profile.
' The four m_SameInfo methods read per-field YES/NO flags and turn the enabled ones into a GROUP
' BY column list. They then count the batch's rows per distinct combination of those columns and
' compare the first group's count with p_lngNumTrs; a mismatch means the values differ inside the
' batch. The three m_TestUnit methods apply a single-transaction rule, either always or, when
' enabled, only for batches that hold a row with EXECPRIORIT = 1. Each method reports a rejection
' through m_GenXmlRptRejet, signals the outcome through the ByRef p_blnSuccess, reuses the
' caller's Command by overwriting its CommandText, and on error rethrows through RaiseComException
' with its own numeric code.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Text
Imports System.IO
Imports Sage.Eb.Sync.Data

Partial Public Class ImplIMP
    Inherits BASE

#Region "Fonction Pricvate"
    ''' <summary>
    ''' Checks that every row of the batch with VIR_TYPE = 3 shares the same values in each column
    ''' the profile enables. p_blnSuccess is cleared first and set True only when the check passes
    ''' or has nothing to check. On a mismatch, one rejection entry is produced for position p_i
    ''' using the caller's recordset p_objRs. The method's own recordset objRs is separate from
    ''' p_objRs and is released here.
    ''' </summary>
    Private Sub m_SameInfoVint(ByRef p_oCmd As Command, ByRef p_objRs As Recordset, ByRef p_blnSuccess As Boolean, ByVal p_lngIdRemise As Long, _
                           ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long)

        'permet de tester si l'information spécifiée par profil client demandée est la même pour toutes les transactions
        '
        '*Entrée:  p_oCmd, l'object command ouvert

        Dim objRs As Recordset = Nothing
        ' One flag per optional column. Each is compared with "YES" case-sensitively, so "yes" or
        ' "Yes" leaves the column out.
        Dim strAgence As String
        Dim strDonOrdre As String
        Dim strPayeur As String
        Dim strDebitedAccount As String
        Dim strExecutionDate As String
        Dim strCurrency As String
        Dim strPriority As String
        Dim strRtgs As String
        Dim strFeeImputation As String
        ' Holds the comma-separated GROUP BY column list. Its length doubles as the test of
        ' whether any flag was enabled.
        Dim sbColSameInfo As New StringBuilder("", 256)
        Dim sbQuery As New StringBuilder("", 1024)

        Try
            p_blnSuccess = False

            ' Every key defaults to "NO", so a profile that lacks a key leaves that column out of
            ' the grouping rather than failing.
            strAgence = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visameagencyfordebitedaccount", "NO")
            strDonOrdre = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visameapplicant", "NO")
            strPayeur = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamepayor", "NO")
            strDebitedAccount = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamedebitedaccount", "NO")
            strExecutionDate = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visameexecutiondate", "NO")
            strCurrency = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamecurrency", "NO")
            strPriority = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamepriority", "NO")
            strRtgs = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamertgs", "NO")
            strFeeImputation = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Visamefeesimputation", "NO")

            'construction du where dynamique pour la détection d'infos identique pour les chèques

            If String.Compare(strAgence, "YES") = 0 Then
                ' The agency code comes from the joined CPTE row (alias c1), not from VIR_TMP. It
                ' is the first candidate, so it is appended with no separator.
                sbColSameInfo.Append("c1.CODEAGENCE")
            End If

            ' From here on, a comma is added only when something is already in the list. The list
            ' therefore never starts or ends with a comma, whatever subset of flags is on. For
            ' example, only payor and currency enabled gives
            ' "VIR_TMP.PAYEUR,VIR_TMP.CURRENCY_AMOUNT".
            If String.Compare(strDonOrdre, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.DONORDRE")
            End If

            If String.Compare(strPayeur, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.PAYEUR")
            End If

            ' The debited-account flag groups on ACCT_FROM, the same column used for the CPTE join
            ' below.
            If String.Compare(strDebitedAccount, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.ACCT_FROM")
            End If

            If String.Compare(strExecutionDate, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.OP_DATE")
            End If

            ' Grouping on CURRENCY_AMOUNT compares the whole stored value of that column, exactly
            ' as stored, across the rows.
            If String.Compare(strCurrency, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.CURRENCY_AMOUNT")
            End If

            If String.Compare(strPriority, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.EXECPRIORIT")
            End If

            If String.Compare(strRtgs, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.EXECRTGS")
            End If

            ' The fee-imputation column is the last candidate, so the column order in the GROUP BY
            ' follows the order of these blocks.
            If String.Compare(strFeeImputation, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.IMP_FRAIS")
            End If

            ' With no flag set to YES there is nothing to compare. The query is skipped and the
            ' batch passes; see the Else branch below.
            If sbColSameInfo.Length <> 0 Then

                ' count(*) with GROUP BY returns one row per distinct combination of the chosen
                ' columns among this entity's batch rows. A uniform batch therefore yields a
                ' single row whose count is the full row count.
                sbQuery.Append("select count(*) AS NUM from VIR_TMP,CPTE c1 where VIR_TMP.VPNAME='")
                ' Entity_Name is placed inside a SQL string literal with each single quote
                ' doubled. A name containing an apostrophe therefore stays inside the literal.
                sbQuery.Append(Replace(Entity_Name, "'", "''"))
                sbQuery.Append("' and VIR_TMP.VIR_TYPE = 3 and VIR_TMP.IDREMISE = ")
                ' p_lngIdRemise is a Long, so its text form is digits with an optional sign and
                ' needs no quoting.
                sbQuery.Append(p_lngIdRemise.ToString())
                ' The inner join to CPTE keeps only rows whose ACCT_FROM matches a CPTE.COMPTE.
                ' Unmatched rows are not counted, which can make a uniform batch's single group
                ' smaller than p_lngNumTrs and lead to rejection.
                sbQuery.Append(" and c1.COMPTE = VIR_TMP.ACCT_FROM GROUP BY ")
                sbQuery.Append(sbColSameInfo.ToString())

                '--- Exécution de la requete
                p_oCmd.CommandText = sbQuery.ToString()
                ' The caller's Command is reused, so its previous CommandText is lost after this
                ' call.
                objRs = p_oCmd.Execute()

                ' EOF means no row matched the filters and join. The check then passes, since
                ' there are no differing values to find.
                If Not objRs.EOF Then
                    ' Only the first group is read. Example: p_lngNumTrs = 3, with DONORDRE values
                    ' A, A, B gives groups of 2 and 1. Whichever comes first is not 3, so the
                    ' batch is rejected. With A, A, A there is one group of 3, and the batch
                    ' passes.
                    If p_lngNumTrs <> CLng(objRs.Fields("NUM").Value) Then
                        ' On rejection, p_blnSuccess keeps the False set at the start. The tag
                        ' "vint" is passed to m_GenXmlRptRejet along with the reject writer.
                        m_GenXmlRptRejet _
                        (p_i, p_objRs, _
                        "IDS_CRTLRM_XXSAME_ERR", _
                        "", _
                        p_hwdRptRejectFile, "vint")
                    Else
                        p_blnSuccess = True
                    End If
                Else
                    p_blnSuccess = True
                End If

                'on détruit les objet
                FreeDbContext(objRs, Nothing, Nothing, 0)

                ' The query builder is dropped here and again after the If. The double assignment
                ' has no effect beyond releasing the reference.
                sbQuery = Nothing

            Else
                ' No enabled flags means success without any database access.
                p_blnSuccess = True
            End If

            'on détruit les objet
            sbColSameInfo = Nothing
            sbQuery = Nothing

        Catch e As Exception

            'on détruit les objet
            sbColSameInfo = Nothing
            sbQuery = Nothing
            ' objRs is still Nothing if the failure happened before Execute returned.
            ' FreeDbContext is called in both cases.
            FreeDbContext(objRs, Nothing, Nothing, 0)

            ' WriteStackTrace is shared state outside this method. Only the first exception raised
            ' while it is False carries the stack trace inside "<!-- -->"; later ones carry the
            ' message alone.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The prefix 3023 identifies this method in the raised message.
                RaiseComException("[3023]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[3023]" & e.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The same uniformity check as m_SameInfoVint, applied to VIR_TYPE = 4 rows. Its profile keys
    ''' use the Vc prefix. It offers only six candidate columns, without priority, RTGS or fee
    ''' imputation. A rejection is tagged "vcom", and errors use code 3024.
    ''' </summary>
    Private Sub m_SameInfoVcom(ByRef p_oCmd As Command, ByRef p_objRs As Recordset, ByRef p_blnSuccess As Boolean, ByVal p_lngIdRemise As Long, _
                                   ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long)

        'permet de tester si l'information spécifiée par profil client demandée est la même pour toutes les transactions
        '
        '*Entrée:  p_oCmd, l'object command ouvert

        Dim objRs As Recordset = Nothing
        Dim strAgence As String
        Dim strDonOrdre As String
        Dim strPayeur As String
        Dim strDebitedAccount As String
        Dim strExecutionDate As String
        Dim strCurrency As String
        ' As in the other checks, the builder's length tells whether any column was enabled.
        Dim sbColSameInfo As New StringBuilder("", 256)
        Dim sbQuery As New StringBuilder("", 1024)

        Try
            p_blnSuccess = False

            ' All six keys default to "NO", so the check only runs for columns the profile
            ' explicitly enables.
            strAgence = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vcsameagencyfordebitedaccount", "NO")
            strDonOrdre = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vcsameapplicant", "NO")
            strPayeur = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vcsamepayor", "NO")
            strDebitedAccount = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vcsamedebitedaccount", "NO")
            strExecutionDate = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vcsameexecutiondate", "NO")
            strCurrency = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vcsamecurrency", "NO")


            'construction du where dynamique pour la détection d'infos identique pour les chèques

            If String.Compare(strAgence, "YES") = 0 Then
                ' The agency comes from CPTE through the c1 alias joined below. It is appended
                ' without a separator because it is the first candidate.
                sbColSameInfo.Append("c1.CODEAGENCE")
            End If

            ' Later columns get a leading comma only when the list is already non-empty.
            If String.Compare(strDonOrdre, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.DONORDRE")
            End If

            If String.Compare(strPayeur, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.PAYEUR")
            End If

            If String.Compare(strDebitedAccount, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.ACCT_FROM")
            End If

            If String.Compare(strExecutionDate, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.OP_DATE")
            End If

            If String.Compare(strCurrency, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.CURRENCY_AMOUNT")
            End If

            ' An empty list skips the query and passes the batch.
            If sbColSameInfo.Length <> 0 Then

                sbQuery.Append("select count(*) AS NUM from VIR_TMP,CPTE c1 where VIR_TMP.VPNAME='")
                ' Single quotes in Entity_Name are doubled so the value stays a single SQL
                ' literal.
                sbQuery.Append(Replace(Entity_Name, "'", "''"))
                ' VIR_TYPE = 4 restricts the count to this method's rows of the batch.
                sbQuery.Append("' and VIR_TMP.VIR_TYPE = 4 and VIR_TMP.IDREMISE = ")
                sbQuery.Append(p_lngIdRemise.ToString())
                ' Only rows with a matching CPTE account take part in the grouping.
                sbQuery.Append(" and c1.COMPTE = VIR_TMP.ACCT_FROM GROUP BY ")
                sbQuery.Append(sbColSameInfo.ToString())

                '--- Exécution de la requete
                p_oCmd.CommandText = sbQuery.ToString()
                ' This overwrites the CommandText of the Command the caller passed in.
                objRs = p_oCmd.Execute()

                ' No matching rows counts as a pass.
                If Not objRs.EOF Then
                    ' A uniform batch gives one group whose count equals p_lngNumTrs. Any split
                    ' makes the first group's count smaller, and the batch is rejected.
                    If p_lngNumTrs <> CLng(objRs.Fields("NUM").Value) Then
                        ' p_blnSuccess stays False; the rejection is tagged "vcom".
                        m_GenXmlRptRejet _
                        (p_i, p_objRs, _
                        "IDS_CRTLRM_XXSAME_ERR", _
                        "", _
                        p_hwdRptRejectFile, "vcom")
                    Else
                        p_blnSuccess = True
                    End If
                Else
                    p_blnSuccess = True
                End If

                'on détruit les objet
                FreeDbContext(objRs, Nothing, Nothing, 0)

                sbQuery = Nothing
            Else
                ' Nothing enabled, nothing to compare: the batch passes.
                p_blnSuccess = True
            End If

            'on détruit les objet
            sbColSameInfo = Nothing
            sbQuery = Nothing

        Catch e As Exception

            'on détruit les objet
            sbColSameInfo = Nothing
            sbQuery = Nothing
            ' The recordset is released even when the exception came from building or executing
            ' the query.
            FreeDbContext(objRs, Nothing, Nothing, 0)

            ' The full stack trace is attached only while the shared WriteStackTrace flag is
            ' unset, and the flag is then set.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The code 3024 distinguishes this method's failures.
                RaiseComException("[3024]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[3024]" & e.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The same uniformity check for VIR_TYPE = 5 rows, driven by Chq-prefixed profile keys. It
    ''' adds FINALITY to the six columns of m_SameInfoVcom. A rejection is tagged "chq", and errors
    ''' use code 3025.
    ''' </summary>
    Private Sub m_SameInfoChq(ByRef p_oCmd As Command, ByRef p_objRs As Recordset, ByRef p_blnSuccess As Boolean, ByVal p_lngIdRemise As Long, _
                           ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long)

        'permet de tester si l'information spécifiée par profil client demandée est la même pour toutes les transactions
        '
        '*Entrée:  p_oCmd, l'object command ouvert

        Dim objRs As Recordset = Nothing
        Dim strAgence As String
        Dim strDonOrdre As String
        Dim strPayeur As String
        Dim strDebitedAccount As String
        Dim strExecutionDate As String
        Dim strCurrency As String
        Dim strFinality As String
        ' The column list grows only for flags equal to "YES".
        Dim sbColSameInfo As New StringBuilder("", 256)
        Dim sbQuery As New StringBuilder("", 1024)

        Try
            p_blnSuccess = False

            ' Every key defaults to "NO".
            strAgence = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Chqsameagencyfordebitedaccount", "NO")
            strDonOrdre = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Chqsameapplicant", "NO")
            strPayeur = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Chqsamepayor", "NO")
            strDebitedAccount = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Chqsamedebitedaccount", "NO")
            strExecutionDate = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Chqsameexecutiondate", "NO")
            strCurrency = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Chqsamecurrency", "NO")
            strFinality = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Chqsamefinality", "NO")


            'construction du where dynamique pour la détection d'infos identique pour les chèques

            If String.Compare(strAgence, "YES") = 0 Then
                ' The first candidate, the agency from CPTE c1, needs no leading comma.
                sbColSameInfo.Append("c1.CODEAGENCE")
            End If

            ' Subsequent columns are comma-separated only after something has been appended.
            If String.Compare(strDonOrdre, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.DONORDRE")
            End If

            If String.Compare(strPayeur, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.PAYEUR")
            End If

            If String.Compare(strDebitedAccount, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.ACCT_FROM")
            End If

            If String.Compare(strExecutionDate, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.OP_DATE")
            End If

            If String.Compare(strCurrency, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.CURRENCY_AMOUNT")
            End If

            ' FINALITY is the extra column this check offers over m_SameInfoVcom.
            If String.Compare(strFinality, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.FINALITY")
            End If

            ' With an empty list the query is skipped and the batch passes.
            If sbColSameInfo.Length <> 0 Then

                sbQuery.Append("select count(*) AS NUM from VIR_TMP,CPTE c1 where VIR_TMP.VPNAME='")
                ' Single quotes in Entity_Name are doubled for the SQL literal.
                sbQuery.Append(Replace(Entity_Name, "'", "''"))
                ' VIR_TYPE = 5 limits the count to this method's rows.
                sbQuery.Append("' and VIR_TMP.VIR_TYPE = 5 and VIR_TMP.IDREMISE = ")
                sbQuery.Append(p_lngIdRemise.ToString())
                ' The join to CPTE drops rows whose ACCT_FROM has no account entry.
                sbQuery.Append(" and c1.COMPTE = VIR_TMP.ACCT_FROM GROUP BY ")
                sbQuery.Append(sbColSameInfo.ToString())

                '--- Exécution de la requete
                p_oCmd.CommandText = sbQuery.ToString()
                ' The caller's Command is reused, and its CommandText is replaced.
                objRs = p_oCmd.Execute()

                ' No rows returned means no conflict, so the batch passes.
                If Not objRs.EOF Then
                    ' Example: p_lngNumTrs = 4 with FINALITY values X, X, X, Y gives groups of 3
                    ' and 1. Neither equals 4, so the batch is rejected.
                    If p_lngNumTrs <> CLng(objRs.Fields("NUM").Value) Then
                        ' p_blnSuccess remains False; the rejection is tagged "chq".
                        m_GenXmlRptRejet _
                        (p_i, p_objRs, _
                        "IDS_CRTLRM_XXSAME_ERR", _
                        "", _
                        p_hwdRptRejectFile, "chq")
                    Else
                        p_blnSuccess = True
                    End If
                Else
                    p_blnSuccess = True
                End If

                'on détruit les objet
                FreeDbContext(objRs, Nothing, Nothing, 0)

                sbQuery = Nothing
            Else
                ' No flag enabled: the batch passes without a query.
                p_blnSuccess = True
            End If

            'on détruit les objet
            sbColSameInfo = Nothing
            sbQuery = Nothing

        Catch e As Exception

            'on détruit les objet
            sbColSameInfo = Nothing
            sbQuery = Nothing
            ' The recordset is freed before the exception is rethrown.
            FreeDbContext(objRs, Nothing, Nothing, 0)

            ' The shared WriteStackTrace flag limits the stack trace to the first reported error.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The code 3025 identifies this method.
                RaiseComException("[3025]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[3025]" & e.Message)
            End If
        End Try

    End Sub


    ''' <summary>
    ''' A uniformity check for VIR_TYPE = 6 rows, using pr-prefixed keys and its own column mapping.
    ''' The presentation flag groups on DONORDRE, and the credited-account flag groups on ACCT_FROM.
    ''' The procedure-type flag groups on the length of MOTIF, and the sequence flag groups on a
    ''' database function result. It still joins CPTE c1 even though no c1 column is grouped. A
    ''' rejection is tagged "prelev", and errors use code 3026.
    ''' </summary>
    Private Sub m_SameInfoPrelev(ByRef p_oCmd As Command, ByRef p_objRs As Recordset, ByRef p_blnSuccess As Boolean, ByVal p_lngIdRemise As Long, _
                      ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long)

        'permet de tester si l'information spécifiée par profil client demandée est la même pour toutes les transactions
        '
        '*Entrée:  p_oCmd, l'object command ouvert

        Dim objRs As Recordset = Nothing
        Dim strPresentation As String
        Dim strPresentationBranch As String
        Dim strType As String
        Dim strPayee As String
        Dim strCreditedAccount As String
        Dim strMaturityDate As String
        Dim strProcedureType As String
        Dim strFinality As String
        Dim strCurrency As String
        Dim strSequence As String
        Dim strUseSequence As String
        ' The column list is built in the order of the flag blocks below.
        Dim sbColSameInfo As New StringBuilder("", 256)
        Dim sbQuery As New StringBuilder("", 1024)

        Try
            p_blnSuccess = False

            ' These keys default to "NO", except prusesequence, which is read just after.
            strPresentation = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamepresentation", "NO")
            strPresentationBranch = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamepresentationbranch", "NO")
            strType = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsametype", "NO")
            strPayee = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamepayee", "NO")
            strCreditedAccount = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamecreditedaccount", "NO")
            strMaturityDate = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamematuritydate", "NO")
            strProcedureType = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsameproceduretype", "NO")
            strFinality = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamefinality", "NO")
            strCurrency = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamecurrency", "NO")
            strSequence = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prsamesequence", "NO")
            ' prusesequence is the only key here that defaults to "YES". Without it in the
            ' profile, the sequence grouping depends on prsamesequence alone.
            strUseSequence = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "prusesequence", "YES")

            'construction du where dynamique pour la détection d'infos identique pour les chèques

            If String.Compare(strPresentation, "YES") = 0 Then
                ' The presentation flag maps to VIR_TMP.DONORDRE. As the first candidate, it is
                ' appended without a comma.
                sbColSameInfo.Append("VIR_TMP.DONORDRE")
            End If

            ' From here on, a comma precedes each column only if the list is already non-empty.
            If String.Compare(strPresentationBranch, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.PRESENTATION_AGENCE")
            End If

            If String.Compare(strType, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                ' The type flag groups on VIR_MODE.
                sbColSameInfo.Append("VIR_TMP.VIR_MODE")
            End If

            If String.Compare(strPayee, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                ' The payee flag groups on VIR_TMP.PAYE.
                sbColSameInfo.Append("VIR_TMP.PAYE")
            End If

            If String.Compare(strCreditedAccount, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                ' The credited-account flag uses ACCT_FROM, the same column the CPTE join relies
                ' on.
                sbColSameInfo.Append("VIR_TMP.ACCT_FROM")
            End If

            If String.Compare(strMaturityDate, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                ' The maturity-date flag groups on OP_DATE.
                sbColSameInfo.Append("VIR_TMP.OP_DATE")
            End If

            If String.Compare(strCurrency, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.CURRENCY_AMOUNT")
            End If

            ' The procedure-type check compares MOTIF only through its length; see the grouping
            ' expression below.
            If String.Compare(strProcedureType, "YES") = 0 Then
                '--- FQ-1023
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                ' {fn length(...)} is the ODBC scalar-function escape, so the group key is the
                ' character count of MOTIF. Two different MOTIF values of equal length fall in the
                ' same group. For example, lengths 4, 4, 4 pass a three-row batch even if the
                ' texts differ.
                sbColSameInfo.Append("{fn length(VIR_TMP.MOTIF)}")
            End If

            ' The finality flag groups on VIR_TMP.FINALITY.
            If String.Compare(strFinality, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                sbColSameInfo.Append("VIR_TMP.FINALITY")
            End If

            ' Both flags must equal "YES" for the sequence column to be added. Either one at "NO"
            ' leaves it out.
            If String.Compare(strUseSequence, "YES") = 0 AndAlso String.Compare(strSequence, "YES") = 0 Then
                If sbColSameInfo.Length <> 0 Then
                    sbColSameInfo.Append(",")
                End If
                ' When Dsn_FiType is 2, the function name is used unqualified. Otherwise it is
                ' prefixed with the dbo schema. The per-row result becomes one more grouping key.
                If Dsn_FiType = 2 Then
                    sbColSameInfo.Append("GroupPrelevByRankOnVirTmp(VIR_TMP.IDTRSVIR)")
                Else
                    sbColSameInfo.Append("dbo.GroupPrelevByRankOnVirTmp(VIR_TMP.IDTRSVIR)")
                End If

            End If

            ' With no flag enabled, nothing is compared and the batch passes.
            If sbColSameInfo.Length <> 0 Then

                sbQuery.Append("select count(*) AS NUM from VIR_TMP,CPTE c1 where VIR_TMP.VPNAME='")
                ' Single quotes in Entity_Name are doubled so the value stays one SQL literal.
                sbQuery.Append(Replace(Entity_Name, "'", "''"))
                ' VIR_TYPE = 6 restricts the count to this method's rows.
                sbQuery.Append("' and VIR_TMP.VIR_TYPE = 6 and VIR_TMP.IDREMISE = ")
                sbQuery.Append(p_lngIdRemise.ToString())
                ' Rows without a matching CPTE account are excluded from every group.
                sbQuery.Append(" and c1.COMPTE = VIR_TMP.ACCT_FROM GROUP BY ")
                sbQuery.Append(sbColSameInfo.ToString())

                '--- Exécution de la requete
                p_oCmd.CommandText = sbQuery.ToString()
                ' The caller's Command is reused, and its CommandText is overwritten.
                objRs = p_oCmd.Execute()

                ' An empty result means no rows to compare, so the batch passes.
                If Not objRs.EOF Then
                    ' Only the first group is compared. Any split of the batch leaves that group
                    ' smaller than p_lngNumTrs, and the batch is rejected.
                    If p_lngNumTrs <> CLng(objRs.Fields("NUM").Value) Then
                        ' p_blnSuccess stays False; the rejection is tagged "prelev".
                        m_GenXmlRptRejet _
                        (p_i, p_objRs, _
                        "IDS_CRTLRM_XXSAME_ERR", _
                        "", _
                        p_hwdRptRejectFile, "prelev")
                    Else
                        p_blnSuccess = True
                    End If
                Else
                    p_blnSuccess = True
                End If

                'on détruit les objet
                FreeDbContext(objRs, Nothing, Nothing, 0)

                sbQuery = Nothing
            Else
                ' No flag enabled means a pass without database access.
                p_blnSuccess = True
            End If

            'on détruit les objet
            sbColSameInfo = Nothing
            sbQuery = Nothing

        Catch e As Exception

            'on détruit les objet
            sbColSameInfo = Nothing
            sbQuery = Nothing
            ' objRs may still be Nothing here; FreeDbContext is called regardless.
            FreeDbContext(objRs, Nothing, Nothing, 0)

            ' The stack trace is attached only for the first error reported while WriteStackTrace
            ' is unset.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The code 3026 identifies this method.
                RaiseComException("[3026]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[3026]" & e.Message)
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Applies the single-transaction rule for VIR_TYPE = 1 batches. With Vtunitremittance at YES,
    ''' more than one transaction is rejected outright. Otherwise a multi-transaction batch is
    ''' rejected only when Vtmakeunitremittanceifurgentpayment is YES and some row has EXECPRIORIT =
    ''' 1. p_blnSuccess is only ever set True here; on rejection it keeps whatever value the caller
    ''' passed in.
    ''' </summary>
    Private Sub m_TestUnitVts(ByRef p_oCmd As Command, ByVal p_lngIdRemise As Long, ByRef p_blnSuccess As Boolean, ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long, ByRef p_objRs As Recordset)

        'permet de tester l'unitéa de la remise virement avec le profil client
        '
        '*Entrée:  p_oCmd, l'object command ouvert
        '*        : p_lngIdRemise, l'identifiant de la remise
        '*        : p_strProfilName, le nom du profil de traitement
        '*        : p_i, position de la transaction dans le fichier donc le résultat 
        '
        '*Sortie:  p_blnSuccess flag de retour de la fonction,
        '


        Dim strActionUnit As String
        ' Read only to decide the urgent-row query in the non-unit branch.
        Dim strMakeUnitRemittanceIfUrgentPayment As String
        Dim objrs As Recordset = Nothing
        ' Holds the count query; it is used only when the urgent rule applies.
        Dim sbSQL As New System.Text.StringBuilder("", 512)

        Try

            ' This key defaults to "NO", so the unconditional single-transaction rule is off
            ' unless the profile enables it.
            strActionUnit = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtunitremittance", "NO")
            'means that if the priority of a virement is Urgent then all virement in this remise have to
            'be urgent (One unit Remittance)
            strMakeUnitRemittanceIfUrgentPayment = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtmakeunitremittanceifurgentpayment", "NO")

            ' The comparison is case-sensitive, so only the exact text "YES" turns the rule on.
            If String.Compare(strActionUnit, "YES") = 0 Then 'if the remittance have to be unique

                ' Example: p_lngNumTrs = 2 is rejected with "vts", and 1 passes. A value of 0 also
                ' passes this test.
                If p_lngNumTrs > 1 Then
                    m_GenXmlRptRejet _
                    (p_i, p_objRs, _
                    "IDS_CRTLRM_XXUNIT_ERR", _
                    "", _
                    p_hwdRptRejectFile, "vts")
                Else
                    p_blnSuccess = True
                End If

            Else

                ' A one-transaction batch always passes here, so the urgent-row query is never
                ' needed for it.
                If p_lngNumTrs = 1 Then
                    p_blnSuccess = True
                Else
                    ' With the urgent rule off, a multi-transaction batch passes without a query.
                    If String.Compare(strMakeUnitRemittanceIfUrgentPayment, "YES") = 0 Then

                        '--- construction de la requete

                        sbSQL.Append("SELECT count(*) AS NUM FROM VIR_TMP WHERE VIR_TMP.EXECPRIORIT = 1 and VIR_TMP.VIR_TYPE = 1 and VIR_TMP.IDREMISE = ")
                        ' The batch id is a Long and is appended as plain digits.
                        sbSQL.Append(p_lngIdRemise.ToString())
                        ' This overwrites the CommandText of the caller's Command.
                        p_oCmd.CommandText = sbSQL.ToString()
                        ' Any row of the batch with EXECPRIORIT = 1 and VIR_TYPE = 1 rejects it,
                        ' because the batch is known to hold more than one transaction.
                        objrs = p_oCmd.Execute()

                        ' A count query returns a row even when the count is 0; the EOF branch
                        ' still treats an empty result as a pass.
                        If Not objrs.EOF Then
                            ' Example: three transactions, one of them with EXECPRIORIT = 1, gives
                            ' NUM = 1, so the batch is rejected.
                            If CLng(objrs.Fields("NUM").Value) >= 1 Then
                                m_GenXmlRptRejet _
                                (p_i, p_objRs, _
                                "IDS_CRTLRM_XXUNIT_ERR", _
                                "", _
                                p_hwdRptRejectFile, "vts")
                            Else
                                p_blnSuccess = True
                            End If
                        Else
                            p_blnSuccess = True
                        End If
                        'on détruit les objet
                        FreeDbContext(objrs, Nothing, Nothing, 0)
                        ' The builder reference is dropped once the query has run.
                        sbSQL = Nothing
                    Else
                        p_blnSuccess = True
                    End If
                End If
            End If


        Catch e As Exception

            'on détruit les objet
            sbSQL = Nothing
            ' objrs is Nothing unless the query path was taken; it is freed either way.
            FreeDbContext(objrs, Nothing, Nothing, 0)

            ' The shared WriteStackTrace flag makes only the first reported error carry the stack
            ' trace.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The code 3027 identifies this method.
                RaiseComException("[3027]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[3027]" & e.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The single-transaction rule for VIR_TYPE = 2 batches, using Vd-prefixed profile keys. More
    ''' than one transaction is rejected when Vdunitremittance is YES. Otherwise a multi-transaction
    ''' batch is rejected only if Vdmakeunitremittanceifurgentpayment is YES and a row has
    ''' EXECPRIORIT = 1. Rejections are tagged "Vdom". p_blnSuccess is only set True, never cleared,
    ''' here.
    ''' </summary>
    Private Sub m_TestUnitVdom(ByRef p_oCmd As Command, ByVal p_lngIdRemise As Long, ByRef p_blnSuccess As Boolean, ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long, ByRef p_objRs As Recordset)

        'permet de tester l'unitéa de la remise domiciliation avec le profil client
        '
        '*Entrée:  p_oCmd, l'object command ouvert
        '*        : p_lngIdRemise, l'identifiant de la remise
        '*        : p_strProfilName, le nom du profil de traitement
        '*        : p_i, position de la transaction dans le fichier donc le résultat 
        '
        '*Sortie:  p_blnSuccess flag de retour de la fonction,
        '


        Dim strActionUnit As String
        ' Used only when the unconditional unit rule is off and the batch has several
        ' transactions.
        Dim strMakeUnitRemittanceIfUrgentPayment As String
        Dim objrs As Recordset = Nothing
        ' The count query is built only on the urgent-rule path.
        Dim sbSQL As New System.Text.StringBuilder("", 512)

        Try

            ' This key defaults to "NO", leaving the unconditional rule off for profiles without
            ' it.
            strActionUnit = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdunitremittance", "NO")
            'means that if the priority of a virement is Urgent then all virement in this remise have to
            'be urgent (One unit Remittance)
            strMakeUnitRemittanceIfUrgentPayment = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdmakeunitremittanceifurgentpayment", "NO")

            ' The comparison is case-sensitive: only "YES" enables the rule.
            If String.Compare(strActionUnit, "YES") = 0 Then 'if the remittance have to be unique

                ' A batch with two or more transactions is rejected; one or fewer passes.
                If p_lngNumTrs > 1 Then
                    m_GenXmlRptRejet _
                    (p_i, p_objRs, _
                    "IDS_CRTLRM_XXUNIT_ERR", _
                    "", _
                    p_hwdRptRejectFile, "Vdom")
                Else
                    p_blnSuccess = True
                End If

            Else

                ' A single transaction always passes, whatever the urgent setting.
                If p_lngNumTrs = 1 Then
                    p_blnSuccess = True
                Else
                    ' With the urgent rule off, the multi-transaction batch passes without a
                    ' query.
                    If String.Compare(strMakeUnitRemittanceIfUrgentPayment, "YES") = 0 Then

                        '--- construction de la requete

                        sbSQL.Append("SELECT count(*) AS NUM FROM VIR_TMP WHERE VIR_TMP.EXECPRIORIT = 1 and VIR_TMP.VIR_TYPE = 2 and VIR_TMP.IDREMISE = ")
                        ' The numeric batch id is appended directly to the SQL text.
                        sbSQL.Append(p_lngIdRemise.ToString())
                        p_oCmd.CommandText = sbSQL.ToString()
                        ' Any row of the batch with EXECPRIORIT = 1 and VIR_TYPE = 2 rejects it.
                        objrs = p_oCmd.Execute()

                        ' An empty result is treated as no urgent row, so the batch passes.
                        If Not objrs.EOF Then
                            ' NUM of 1 or more means at least one urgent row in a batch of several
                            ' transactions, which is rejected.
                            If CLng(objrs.Fields("NUM").Value) >= 1 Then
                                m_GenXmlRptRejet _
                                (p_i, p_objRs, _
                                "IDS_CRTLRM_XXUNIT_ERR", _
                                "", _
                                p_hwdRptRejectFile, "Vdom")
                            Else
                                p_blnSuccess = True
                            End If
                        Else
                            p_blnSuccess = True
                        End If
                        'on détruit les objet
                        FreeDbContext(objrs, Nothing, Nothing, 0)
                        ' The builder reference is released after the query.
                        sbSQL = Nothing
                    Else
                        p_blnSuccess = True
                    End If
                End If
            End If


        Catch e As Exception

            'on détruit les objet
            sbSQL = Nothing
            ' The recordset is freed before rethrowing, whether or not the query ran.
            FreeDbContext(objrs, Nothing, Nothing, 0)

            ' The stack trace is included only on the first error reported while the shared
            ' WriteStackTrace flag is unset.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The code 3028 identifies this method.
                RaiseComException("[3028]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[3028]" & e.Message)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' The single-transaction rule for VIR_TYPE = 3 batches, driven by Vi-prefixed keys. Its
    ''' structure is the same as m_TestUnitVts. Rejections are tagged "vint", and errors use code
    ''' 3029. As in the other unit checks, p_blnSuccess is set True on a pass and left untouched on
    ''' a rejection.
    ''' </summary>
    Private Sub m_TestUnitVint(ByRef p_oCmd As Command, ByVal p_lngIdRemise As Long, ByRef p_blnSuccess As Boolean, ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long, ByRef p_objRs As Recordset)

        'permet de tester l'unitéa de la remise interne avec le profil client
        '
        '*Entrée:  p_oCmd, l'object command ouvert
        '*        : p_lngIdRemise, l'identifiant de la remise
        '*        : p_strProfilName, le nom du profil de traitement
        '*        : p_i, position de la transaction dans le fichier donc le résultat 
        '
        '*Sortie:  p_blnSuccess flag de retour de la fonction,
        '


        Dim strActionUnit As String
        ' Consulted only when Viunitremittance is not YES and the batch has more than one
        ' transaction.
        Dim strMakeUnitRemittanceIfUrgentPayment As String
        Dim objrs As Recordset = Nothing
        ' Used only for the urgent-row count query.
        Dim sbSQL As New System.Text.StringBuilder("", 512)

        Try

            ' This key defaults to "NO", so the unconditional rule needs an explicit YES in the
            ' profile.
            strActionUnit = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Viunitremittance", "NO")
            'means that if the priority of a virement is Urgent then all virement in this remise have to
            'be urgent (One unit Remittance)
            strMakeUnitRemittanceIfUrgentPayment = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vimakeunitremittanceifurgentpayment", "NO")

            ' Only the exact, case-sensitive text "YES" enables the rule.
            If String.Compare(strActionUnit, "YES") = 0 Then 'if the remittance have to be unique

                ' Example: p_lngNumTrs = 5 is rejected, and 1 passes.
                If p_lngNumTrs > 1 Then
                    m_GenXmlRptRejet _
                    (p_i, p_objRs, _
                    "IDS_CRTLRM_XXUNIT_ERR", _
                    "", _
                    p_hwdRptRejectFile, "vint")
                Else
                    p_blnSuccess = True
                End If

            Else

                ' One transaction passes here without any query.
                If p_lngNumTrs = 1 Then
                    p_blnSuccess = True
                Else
                    ' Without the urgent rule, several transactions are accepted as they are.
                    If String.Compare(strMakeUnitRemittanceIfUrgentPayment, "YES") = 0 Then

                        '--- construction de la requete

                        sbSQL.Append("SELECT count(*) AS NUM FROM VIR_TMP WHERE VIR_TMP.EXECPRIORIT = 1 and VIR_TMP.VIR_TYPE = 3 and VIR_TMP.IDREMISE = ")
                        ' The batch id is a Long, appended as digits.
                        sbSQL.Append(p_lngIdRemise.ToString())
                        p_oCmd.CommandText = sbSQL.ToString()
                        ' Any row of the batch with EXECPRIORIT = 1 and VIR_TYPE = 3 rejects it.
                        objrs = p_oCmd.Execute()

                        ' An empty result is handled as a pass.
                        If Not objrs.EOF Then
                            ' Example: four transactions with two urgent rows gives NUM = 2, so
                            ' the batch is rejected.
                            If CLng(objrs.Fields("NUM").Value) >= 1 Then
                                m_GenXmlRptRejet _
                                (p_i, p_objRs, _
                                "IDS_CRTLRM_XXUNIT_ERR", _
                                "", _
                                p_hwdRptRejectFile, "vint")
                            Else
                                p_blnSuccess = True
                            End If
                        Else
                            p_blnSuccess = True
                        End If
                        'on détruit les objet
                        FreeDbContext(objrs, Nothing, Nothing, 0)
                        ' The builder reference is dropped after use.
                        sbSQL = Nothing
                    Else
                        p_blnSuccess = True
                    End If
                End If
            End If


        Catch e As Exception

            'on détruit les objet
            sbSQL = Nothing
            ' objrs is freed even if it was never assigned.
            FreeDbContext(objrs, Nothing, Nothing, 0)

            ' The shared WriteStackTrace flag ensures the stack trace is attached only once.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' The code 3029 identifies this method.
                RaiseComException("[3029]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[3029]" & e.Message)
            End If
        End Try
    End Sub

#End Region

End Class
