' Translates one field of a payment XML message at a time into the numeric code or SQL-ready text
' used by the rest of ImplIMP, with one handler for each of three payment types. Each handler
' receives the element's path and its value by reference. It tests the path against a fixed list
' of fragments in order and rewrites the value in place for the first fragment the path contains,
' while a path matching none leaves the value untouched. The general/type fragment compares the
' value with the handler's own type, and the transaction_category fragment passes that same type
' code to m_TestCatSerie, reporting a level-specific error if the check fails. Exceptions are
' re-raised through RaiseComException with a handler-specific number, and the WriteStackTrace flag
' lets only the first such report carry a stack trace.
Imports COMMONPAY
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Partial Public Class ImplIMP
    Inherits BASE

    ''' <summary>
    ''' Handles OP messages. True is returned only when the general/type value is not OP, after that
    ''' value is set to 0. Every other path returns False. p_oCmd is used only by being passed on to
    ''' m_TestCatSerie.
    ''' </summary>
    Private Function m_CtrlI_op(ByVal p_strXmlPath As String, ByRef p_strValue As String, ByRef p_oCmd As ADODB.Command, ByVal p_strLevel As String) As Boolean
        Try
            ' An RM level is reported with ERROR3 before any path is tested.
            If String.Compare(p_strLevel, "RM") = 0 Then
                RaiseComException(ERROR3)
            End If

            If p_strXmlPath.Contains("general/type") Then
                ' String.Compare is case-sensitive here, so op or Op counts as a mismatch. A
                ' Nothing value also compares unequal and becomes 0.
                If (String.Compare(p_strValue, "OP") <> 0) Then
                    p_strValue = "0"
                    Return True
                Else
                    ' 7 is the OP code, and the same number is handed to m_TestCatSerie below, so
                    ' the two must change together.
                    p_strValue = "7"
                    Return False
                End If
            End If

            If p_strXmlPath.Contains("general/transaction_category") Then
                ' m_TestCatSerie receives the type code, the level, the command and the raw
                ' category value. On failure the error chosen depends only on whether the level is
                ' exactly RM.
                If Not m_TestCatSerie(7, p_strLevel, p_oCmd, p_strValue) Then
                    If String.Compare(p_strLevel, "RM") = 0 Then
                        RaiseComException(ERROR2_RM_LEVEL)
                    Else
                        RaiseComException(ERROR1_TRM_LEVEL)
                    End If
                End If

                Return False
            End If

            If p_strXmlPath.Contains("transfer/invoices_nb") Then
                ' An empty or Nothing invoice count becomes 0. Any other text passes through
                ' unchanged, with no numeric check.
                If String.IsNullOrEmpty(p_strValue) Then p_strValue = "0"
                Return False
            End If

            ' Paths that contain none of the fragments above leave the value as it came.
            Return False
        Catch ex As Exception
            ' WriteStackTrace is read and set by all three handlers and is not reset here. So only
            ' the first failure among them appends the stack trace inside an XML comment, and
            ' later ones send just the numbered message.
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[1008]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1008]" & ex.Message)
            End If
        End Try

    End Function
    ''' <summary>
    ''' Handles IN messages, with the same return rule as the OP handler. For enumerated fields the
    ''' upper-cased value is looked up, unlisted text becomes 10000, and in most branches an empty
    ''' value stays empty.
    ''' </summary>
    Private Function m_CtrlI_vint(ByVal p_strXmlPath As String, ByRef p_strValue As String, ByRef p_oCmd As ADODB.Command, ByVal p_strLevel As String) As Boolean
        Try
            If p_strXmlPath.Contains("general/type") Then
                If (String.Compare(p_strValue, "IN") <> 0) Then
                    p_strValue = "0"
                    Return True
                Else
                    ' 3 is the IN code and matches the number passed to m_TestCatSerie below.
                    p_strValue = "3"
                    Return False
                End If
            End If

            If p_strXmlPath.Contains("general/transaction_category") Then
                If Not m_TestCatSerie(3, p_strLevel, p_oCmd, p_strValue) Then
                    If String.Compare(p_strLevel, "RM") = 0 Then
                        RaiseComException(ERROR2_RM_LEVEL)
                    Else
                        RaiseComException(ERROR1_TRM_LEVEL)
                    End If
                End If

                Return False
            End If

            If p_strXmlPath.Contains("transfer/amount_expression") Then
                ' ToUpper makes every lookup case-insensitive. A Nothing value throws at this call
                ' and is reported as a [1012] error. Unlike most branches, an empty amount
                ' expression becomes 0 rather than staying empty.
                Select Case p_strValue.ToString.ToUpper
                    Case "TRANSFERT CURRENCY"
                        p_strValue = "1"
                    Case "DEBITED ACCOUNT CURRENCY"
                        p_strValue = "2"
                    Case ""
                        p_strValue = "0"
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            ' For example, salary is upper-cased to SALARY and becomes 1, while an unlisted code
            ' such as XYZ becomes 10000.
            If p_strXmlPath.Contains("transfer/finality") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "SALARY"
                        p_strValue = "1"
                    Case "PENSION"
                        p_strValue = "3"
                    Case "OTHERS"
                        p_strValue = "11"
                    Case "CASH"
                        p_strValue = "30"
                    Case "CORT"
                        p_strValue = "31"
                    Case "DIVI"
                        p_strValue = "32"
                    Case "HEDG"
                        p_strValue = "33"
                    Case "INTC"
                        p_strValue = "34"
                    Case "INTE"
                        p_strValue = "35"
                    Case "LOAN"
                        p_strValue = "36"
                    Case "SECU"
                        p_strValue = "37"
                    Case "SSBE"
                        p_strValue = "38"
                    Case "TAXS"
                        p_strValue = "39"
                    Case "TRAD"
                        p_strValue = "40"
                    Case "VATX"
                        p_strValue = "41"
                    Case "WHLD"
                        p_strValue = "42"
                    Case "GOVT"
                        p_strValue = "43"
                    Case "SUPP"
                        p_strValue = "44"
                    ' This empty Case keeps an empty value empty. Without it the value would fall
                    ' to Case Else and become 10000.
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            If p_strXmlPath.Contains("transfer/fees_imputation") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "PAYOR"
                        p_strValue = "1"
                    Case "PAYEE"
                        p_strValue = "2"
                    Case "SHARED"
                        p_strValue = "3"
                    ' SLEV maps to 5 only in this handler. The CO handler has no such case, so the
                    ' same input there becomes 10000.
                    Case "SLEV"
                        p_strValue = "5"
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            If p_strXmlPath.Contains("transfer/payment_mode") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "STANDARD"
                        p_strValue = "1"
                    Case "CHECK PAYOR BANK"
                        p_strValue = "2"
                    Case "CHECK PAYEE BANK"
                        p_strValue = "3"
                    Case "HOLD"
                        p_strValue = "13"
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            ' This fragment is not contained in the beneficiary-bank path below, because that path
            ' continues with _bank before the slash, so neither branch shadows the other.
            If p_strXmlPath.Contains("instructions/to_beneficiary/notice_mode") Then
                Select Case p_strValue.ToString.ToUpper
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
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            ' Uses the same five codes as the beneficiary notice mode, so a change to one table
            ' usually belongs in both.
            If p_strXmlPath.Contains("instructions/to_beneficiary_bank/notice_mode") Then
                Select Case p_strValue.ToString.ToUpper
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
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            ' Both place fields map COUNTRY to 0 and ABROAD to 1. Empty text stays empty, and
            ' anything else becomes 10000.
            If p_strXmlPath.Contains("declaration/Stocking_place") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "COUNTRY"
                        p_strValue = "0"
                    Case "ABROAD"
                        p_strValue = "1"
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            If p_strXmlPath.Contains("declaration/Selling_place") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "COUNTRY"
                        p_strValue = "0"
                    Case "ABROAD"
                        p_strValue = "1"
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            If p_strXmlPath.Contains("declaration/Type_of_action") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "CAPITAL"
                        p_strValue = "0"
                    Case "SERVICES"
                        p_strValue = "1"
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            ' Here Case Else catches both unlisted and empty text, so neither becomes 10000. Every
            ' outcome of this Select is a non-empty code, with 0 for anything not listed.
            If p_strXmlPath.Contains("payment_advice/mode") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "EDI"
                        p_strValue = "1"
                    Case "EMAIL"
                        p_strValue = "2"
                    Case "FAX"
                        p_strValue = "3"
                    Case "POST"
                        p_strValue = "4"
                    Case "URI"
                        p_strValue = "5"
                    Case Else
                        p_strValue = "0"
                End Select

                If String.IsNullOrEmpty(p_strValue) Then p_strValue = "0"
                Return False
            End If

            ' The address becomes two SQL string literals separated by a comma. The first holds at
            ' most 70 characters and the second holds the rest, or null. With 100 characters the
            ' result is N'<first 70>',N'<last 30>'. With exactly 70 characters the second literal
            ' is N''.
            If p_strXmlPath.Contains("payment_advice/hold_information/address") Then
                ' An empty or Nothing address is returned unchanged, not as a pair of literals.
                If Not String.IsNullOrEmpty(p_strValue) Then
                    ' The split counts raw characters, and quotes are doubled only afterwards in
                    ' each part, so a quote pair is never cut between the two literals. An escaped
                    ' literal can therefore exceed 70 characters. For example, O'Neil gives
                    ' N'O''Neil',null.
                    If p_strValue.Length < 70 Then
                        p_strValue = "N'" & p_strValue.Substring(0, p_strValue.Length).Replace("'", "''") & "',null"
                    Else
                        p_strValue = "N'" & p_strValue.Substring(0, 70).Replace("'", "''") & "',N'" & p_strValue.Substring(70).Replace("'", "''") & "'"
                    End If
                End If

                Return False
            End If

            ' These flags only default an empty value to 0. Any non-empty text passes through
            ' unchanged, including values other than 0 or 1.
            If p_strXmlPath.Contains("instructions/net_settlement") Then
                If String.IsNullOrEmpty(p_strValue) Then p_strValue = "0"
                Return False
            End If

            If p_strXmlPath.Contains("instructions/rtgs") Then
                If String.IsNullOrEmpty(p_strValue) Then p_strValue = "0"
                Return False
            End If

            If p_strXmlPath.Contains("instructions/intra_company") Then
                If String.IsNullOrEmpty(p_strValue) Then p_strValue = "0"
                Return False
            End If

            If p_strXmlPath.Contains("instructions/priority") Then
                If String.IsNullOrEmpty(p_strValue) Then p_strValue = "0"
                Return False
            End If

            If p_strXmlPath.Contains("declaration/direct_declaration") Then
                If String.IsNullOrEmpty(p_strValue) Then p_strValue = "0"
                Return False
            End If

            ' Same default as the OP handler's invoice count.
            If p_strXmlPath.Contains("transfer/invoices_nb") Then
                If String.IsNullOrEmpty(p_strValue) Then p_strValue = "0"
                Return False
            End If

            ' Paths matching no fragment leave the value unchanged.
            Return False
        Catch ex As Exception
            ' Same single-stack-trace rule as the OP handler, reported under number 1012.
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[1012]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1012]" & ex.Message)
            End If
        End Try

    End Function
    ''' <summary>
    ''' Handles CO messages, with the same return rule as the other two handlers. Several fields
    ''' share paths with the IN handler but accept fewer values, so an input valid there can become
    ''' 10000 here.
    ''' </summary>
    Private Function m_CtrlI_vcom(ByVal p_strXmlPath As String, ByRef p_strValue As String, ByRef p_oCmd As ADODB.Command, ByVal p_strLevel As String) As Boolean
        Try
            If p_strXmlPath.Contains("general/type") Then
                If (String.Compare(p_strValue, "CO") <> 0) Then
                    p_strValue = "0"
                    Return True
                Else
                    ' 4 is the CO code and matches the number passed to m_TestCatSerie below.
                    p_strValue = "4"
                    Return False
                End If
            End If

            If p_strXmlPath.Contains("general/transaction_category") Then
                ' Same level-dependent error choice as in the other handlers, with 4 as the type
                ' code.
                If Not m_TestCatSerie(4, p_strLevel, p_oCmd, p_strValue) Then
                    If String.Compare(p_strLevel, "RM") = 0 Then
                        RaiseComException(ERROR2_RM_LEVEL)
                    Else
                        RaiseComException(ERROR1_TRM_LEVEL)
                    End If
                End If

                Return False
            End If

            If p_strXmlPath.Contains("transfer/fees_imputation") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "PAYOR"
                        p_strValue = "1"
                    Case "PAYEE"
                        p_strValue = "2"
                    Case "SHARED"
                        p_strValue = "3"
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            ' LTCHECK maps to 5 only here. CHECK PAYOR BANK, CHECK PAYEE BANK and HOLD, which the
            ' IN handler accepts, become 10000 in this handler.
            If p_strXmlPath.Contains("transfer/payment_mode") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "STANDARD"
                        p_strValue = "1"
                    Case "LTCHECK"
                        p_strValue = "5"
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            ' As in the IN handler, both unlisted and empty text become 0 rather than 10000.
            If p_strXmlPath.Contains("payment_advice/mode") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "EDI"
                        p_strValue = "1"
                    Case "EMAIL"
                        p_strValue = "2"
                    Case "FAX"
                        p_strValue = "3"
                    Case "POST"
                        p_strValue = "4"
                    Case "URI"
                        p_strValue = "5"
                    Case Else
                        p_strValue = "0"
                End Select

                If String.IsNullOrEmpty(p_strValue) Then p_strValue = "0"
                Return False
            End If

            ' Same two-literal split as in the IN handler: at most 70 raw characters in the first
            ' N-prefixed literal and the rest, or null, in the second, with quotes doubled in each
            ' part.
            If p_strXmlPath.Contains("payment_advice/hold_information/address") Then
                If Not String.IsNullOrEmpty(p_strValue) Then
                    If p_strValue.Length < 70 Then
                        p_strValue = "N'" & p_strValue.Substring(0, p_strValue.Length).Replace("'", "''") & "',null"
                    Else
                        p_strValue = "N'" & p_strValue.Substring(0, 70).Replace("'", "''") & "',N'" & p_strValue.Substring(70).Replace("'", "''") & "'"
                    End If
                End If

                Return False
            End If

            ' FIN becomes 1 and NFI becomes 2. Empty stays empty, and anything else becomes 10000.
            If p_strXmlPath.Contains("financing/payment_indicator") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "FIN"
                        p_strValue = "1"
                    Case "NFI"
                        p_strValue = "2"
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            ' Like payment_advice/mode, an empty action becomes 0. The other enumerations in this
            ' handler leave an empty value empty.
            If p_strXmlPath.Contains("financing/payment_action") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "SYSTEMATIC PAYMENT"
                        p_strValue = "1"
                    Case "PAYMENT PROPOSAL"
                        p_strValue = "2"
                    Case "MATURE TRANSFER"
                        p_strValue = "3"
                    Case ""
                        p_strValue = "0"
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            ' This fragment has no parent element, so it matches at any depth, but only if no
            ' earlier fragment in this handler matched first.
            If p_strXmlPath.Contains("invoice_amountgap_reason") Then
                Select Case p_strValue.ToString.ToUpper
                    Case "AGREED PAYMENT"
                        p_strValue = "1"
                    Case "DAMAGED GOODS"
                        p_strValue = "2"
                    Case "EXPRESS DELIVERY"
                        p_strValue = "3"
                    Case "PRICE INFORMATION"
                        p_strValue = "4"
                    Case "PROOF OF DELIVERY REQUIRED"
                        p_strValue = "5"
                    Case "PARTIAL PAYMENT"
                        p_strValue = "6"
                    Case "CONTAINERS RETURN FEES INCLUDED"
                        p_strValue = "7"
                    Case "INVOICE ERROR"
                        p_strValue = "8"
                    ' ZZZ is looked up literally after upper-casing, so zzz also maps to 9.
                    Case "ZZZ"
                        p_strValue = "9"
                    Case ""
                    Case Else
                        p_strValue = "10000"
                End Select

                Return False
            End If

            ' Paths matching no fragment leave the value unchanged.
            Return False
        Catch ex As Exception
            ' Failures are reported under number 1015, with the same single-stack-trace rule
            ' shared with the other handlers.
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[1015]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1015]" & ex.Message)
            End If
        End Try

    End Function

End Class
