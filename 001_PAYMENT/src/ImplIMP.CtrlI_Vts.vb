' Checks and normalizes one field value from an XML payment message for this interface, choosing
' the rule by the field's XML path. Most labelled fields become numeric codes. Flag and count
' fields default to "0" when empty. The transaction category is checked through m_TestCatSerie
' using the caller's ADO command and level. The Boolean result is True only when general/type
' holds something other than "FT". Any exception is re-raised as a COM error tagged [1007], and
' the instance flag WriteStackTrace controls whether the stack trace is attached.
Option Strict Off
Option Explicit On



Partial Public Class ImplIMP
    Inherits BASE

#Region "Constantes"

#End Region


#Region "Accès aux valeurs externes"

    ''' -----------------------------------------------------------------------------
    ''' <summary>Contrôle des valeurs spécifiques à l'interface vista transition</summary>
    ''' 
    ''' <remarks>   </remarks>
    ''' <param name="p_strXmlPath"></param>
    ''' <param name="p_strValue"></param>
    ''' <param name="p_oCmd"></param>
    ''' <param name="p_strLevel"></param>
    ''' <returns></returns>
    ''' -----------------------------------------------------------------------------
    Private Function m_CtrlI_vts(ByVal p_strXmlPath As String, ByRef p_strValue As String, ByRef p_oCmd As ADODB.Command, ByVal p_strLevel As String) As Boolean
        ' Paths are matched with case-sensitive Contains tests, checked in order, and the first
        ' block that matches returns. A path containing two of these keys is therefore handled
        ' only by the earlier block.
        Try


            'general/type
            'It must not be an 'FT'
            If (p_strXmlPath.Contains("general/type")) Then

                'On vérifie s'il l'on trouve un FT
                If String.Compare(p_strValue, "FT") <> 0 Then
                    ' String.Compare here is case-sensitive, so only "FT" exactly counts as a
                    ' match. For example, "XX" or "ft" become "0" and return True, while "FT"
                    ' becomes "1" and returns False.
                    p_strValue = "0"
                    Return True
                End If

                p_strValue = "1"
                Return False

            End If

            'general/transaction_category
            'Testing category Serie
            If (p_strXmlPath.Contains("general/transaction_category")) Then

                ' m_TestCatSerie receives 1, the level, the command and the value. When it returns
                ' False, the error raised depends on the level: "RM" gives ERROR2_RM_LEVEL and any
                ' other level gives ERROR1_TRM_LEVEL.
                If (Not m_TestCatSerie(1, p_strLevel, p_oCmd, p_strValue)) Then
                    If (String.Compare(p_strLevel, "RM") = 0) Then
                        RaiseComException(ERROR2_RM_LEVEL)
                    Else
                        RaiseComException(ERROR1_TRM_LEVEL)
                    End If
                End If

                Return False

            End If

            'transfer/amount_expression

            If (p_strXmlPath.Contains("transfer/amount_expression")) Then

                ' ToUpper makes label matching case-insensitive, so "debited account currency"
                ' maps to "2". If p_strValue is Nothing, the ToString call throws a
                ' NullReferenceException, which the Catch below reports as [1007].
                Select Case p_strValue.ToString().ToUpper

                    Case "TRANSFERT CURRENCY"
                        'Code "TRANSFERT CURRENCY" = "TRANSFERT CURRENCY"
                        p_strValue = "1"
                    Case "DEBITED ACCOUNT CURRENCY"
                        'Code "DEBITED ACCOUNT CURRENCY" = "DEBITED ACCOUNT CURRENCY"
                        p_strValue = "2"
                    ' In this block an empty value is turned into "0". The later label blocks
                    ' leave an empty value unchanged.
                    Case ""
                        p_strValue = "0"
                    Case Else 'NA
                        ' Any label not listed maps to the code "10000". For example, "EURO"
                        ' becomes "10000".
                        p_strValue = "10000"
                End Select

                Return False

            End If

            'transfer/fees_imputation


            If (p_strXmlPath.Contains("transfer/fees_imputation")) Then

                Select Case p_strValue.ToString().ToUpper

                    Case "PAYOR"
                        'Code "PAYOR" = "ORDERING CUSTOMER"
                        p_strValue = "1"
                    Case "PAYEE"
                        'Code "PAYEE" = "BENEFICIAIRE"
                        p_strValue = "2"
                    Case "SHARED"
                        'Code "SHARED" = "BOTH"
                        p_strValue = "3"
                    ' This empty Case does nothing, so an empty value stays "". Without it, an
                    ' empty value would fall to Case Else and become "10000".
                    Case ""
                    Case Else 'NA
                        p_strValue = "10000"
                End Select

                Return False

            End If

            'transfer/payment_mode

            If (p_strXmlPath.Contains("transfer/payment_mode")) Then

                ' The codes here are 1 to 3 for the three listed modes, with the same empty and
                ' unknown handling as fees_imputation.
                Select Case p_strValue.ToString().ToUpper

                    Case "STANDARD"
                        'Code "STANDARD" = "STANDARD"
                        p_strValue = "1"
                    Case "CHECK PAYOR BANK"
                        'Code "CHECK PAYOR BANK" = "CHECK PAYOR BANK"
                        p_strValue = "2"
                    Case "CHECK PAYEE BANK"
                        'Code "CHECK PAYEE BANK" = "CHECK PAYEE BANK"
                        p_strValue = "3"
                    Case ""
                    Case Else 'NA
                        p_strValue = "10000"
                End Select

                Return False

            End If

            'transfer/finality
            If (p_strXmlPath.Contains("transfer/finality")) Then


                ' The codes are not contiguous: STANDARD gives 0, SECURITIES gives 25 and FOREIGN
                ' EXCHANGE gives 26.
                Select Case p_strValue.ToString().ToUpper

                    Case "STANDARD"
                        'Code "STANDARD" = "STANDARD"
                        p_strValue = "0"
                    Case "SECURITIES"
                        'Code "SECURITIES" = "SECURITIES"
                        p_strValue = "25"
                    Case "FOREIGN EXCHANGE"
                        'Code "FOREIGN EXCHANGE" = "FOREIGN EXCHANGE"
                        p_strValue = "26"
                    Case ""
                    Case Else 'NA
                        p_strValue = "10000"
                End Select

                Return False

            End If

            'declaration/Stocking_place
            If (p_strXmlPath.Contains("declaration/Stocking_place")) Then

                ' Stocking_place and Selling_place use the same mapping, COUNTRY 0 and ABROAD 1.
                ' The path test is case-sensitive, so the capital S in the path must match.
                Select Case p_strValue.ToString().ToUpper

                    Case "COUNTRY"
                        'Code "COUNTRY" = "COUNTRY"
                        p_strValue = "0"
                    Case "ABROAD"
                        'Code "ABROAD" = "ABROAD"
                        p_strValue = "1"
                    Case ""
                    Case Else 'NA
                        p_strValue = "10000"
                End Select

                Return False

            End If

            'declaration/Selling_place
            If (p_strXmlPath.Contains("declaration/Selling_place")) Then

                Select Case p_strValue.ToString().ToUpper

                    Case "COUNTRY"
                        'Code "COUNTRY" = "COUNTRY"
                        p_strValue = "0"
                    Case "ABROAD"
                        'Code "ABROAD" = "ABROAD"
                        p_strValue = "1"
                    Case ""
                    Case Else 'NA
                        p_strValue = "10000"
                End Select

                Return False

            End If

            'declaration/Type_of_action
            If (p_strXmlPath.Contains("declaration/Type_of_action")) Then

                ' CAPITAL maps to 0 and SERVICES to 1. Empty and unknown values are handled as in
                ' the other label blocks.
                Select Case p_strValue.ToString().ToUpper

                    Case "CAPITAL"
                        'Code "CAPITAL" = "CAPITAL"
                        p_strValue = "0"
                    Case "SERVICES"
                        'Code "SERVICES" = "SERVICES"
                        p_strValue = "1"
                    Case ""
                    Case Else 'NA
                        p_strValue = "10000"
                End Select

                Return False

            End If


            'instructions/to_beneficiary/notice_mode
            If (p_strXmlPath.Contains("instructions/to_beneficiary/notice_mode")) Then


                Select Case p_strValue.ToString().ToUpper


                    ' The label must be exactly "PHON" after upper-casing. "PHONE" does not match,
                    ' falls to Case Else and becomes "10000".
                    Case "PHON"
                        p_strValue = "1"
                    Case "FAX"
                        p_strValue = "2"
                    Case "TELEX"
                        p_strValue = "3"
                    Case "SWIFT"
                        p_strValue = "4"
                    Case "OTHER"
                        p_strValue = "5"
                    Case ""
                    Case Else 'NA
                        p_strValue = "10000"
                End Select

                Return False
            End If

            'instructions/net_settlement
            If (p_strXmlPath.Contains("instructions/net_settlement")) Then

                ' An empty or Nothing flag defaults to "0". Any non-empty value passes through
                ' unchanged, so "1" stays "1" and "abc" stays "abc".
                If (String.IsNullOrEmpty(p_strValue)) Then
                    p_strValue = "0"
                End If

                Return False
            End If

            'instructions/rtgs
            If (p_strXmlPath.Contains("instructions/rtgs")) Then
                ' This block follows the same default-to-"0" rule as net_settlement.
                If (String.IsNullOrEmpty(p_strValue)) Then
                    p_strValue = "0"
                End If

                Return False
            End If

            'instructions/intra_company
            If (p_strXmlPath.Contains("instructions/intra_company")) Then
                ' This block also defaults an empty or Nothing value to "0" and keeps anything
                ' else as it is.
                If (String.IsNullOrEmpty(p_strValue)) Then
                    p_strValue = "0"
                End If
                Return False
            End If

            'instructions/priority
            If (p_strXmlPath.Contains("instructions/priority")) Then
                If (String.IsNullOrEmpty(p_strValue)) Then
                    p_strValue = "0"
                End If
                Return False
            End If

            'declaration/direct_declaration
            If (p_strXmlPath.Contains("declaration/direct_declaration")) Then
                ' This block applies the same default to the declaration flag, defaulting empty or
                ' Nothing to "0".
                If (String.IsNullOrEmpty(p_strValue)) Then
                    p_strValue = "0"
                End If
                Return False
            End If

            'transfer/invoices_nb
            If (p_strXmlPath.Contains("transfer/invoices_nb")) Then
                ' This block defaults the invoice count to "0" when empty. It does not check that
                ' a non-empty value is numeric.
                If (String.IsNullOrEmpty(p_strValue)) Then
                    p_strValue = "0"
                End If
                Return False
            End If

            ' A path matching no block keeps its value untouched and returns False.
            Return False

        Catch ex As Exception
            ' WriteStackTrace is instance state and is not reset here. Only the first exception on
            ' this instance includes the stack trace, inside HTML comment markers. Later
            ' exceptions carry just "[1007]" plus the message.
            If Me.WriteStackTrace = False Then
                Me.WriteStackTrace = True
                RaiseComException("[1007]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1007]" & ex.Message)
            End If
        End Try


    End Function
#End Region

End Class
