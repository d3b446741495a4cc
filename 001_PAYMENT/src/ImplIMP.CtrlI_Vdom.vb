' Rewrites one imported field value in place, choosing the rule by testing the field's XML path
' with Contains. Most rules replace a text code with a numeric string, put "0" in place of an
' empty flag, or split an address into two quoted SQL literals. The transaction category is
' instead checked through m_TestCatSerie. The branches are tested in order and the first path that
' matches wins. The Boolean result is True only when general/type holds something other than "DO";
' every other branch returns False, and any exception becomes a COM exception tagged [1008].
Imports PAYMENT.COMMONPAY.B002
Imports Sage.Eb.Sync.Data
Imports System.Data.OleDb
Imports TranscodageLib
Partial Public Class ImplIMP
    Inherits BASE

#Region "Controls Int (CtrlI)"

    ''' <summary>
    ''' Callers must read p_strValue back after the call, because every rewrite happens through this
    ''' ByRef argument. p_oCmd and p_strLevel are used only by the transaction_category branch, and
    ''' the command is passed straight on to m_TestCatSerie. Note that the return value is not a
    ''' success flag: False is returned for almost every path.
    ''' </summary>
    Private Function m_CtrlI_vdom(ByVal p_strXmlPath As String, ByRef p_strValue As String, ByRef p_oCmd As ADODB.Command, ByVal p_strLevel As String) As Boolean

        ' Any exception raised inside the branches is caught below and reported with code [1008].
        ' This includes the NullReferenceException thrown when p_strValue is Nothing and a Select
        ' branch calls ToString on it.
        Try
            ' Matching is by substring rather than exact path, so any longer path containing
            ' "general/type" also lands here. Because the ElseIf chain stops at the first hit,
            ' adding a broader pattern above an existing one would hide it.
            If p_strXmlPath.Contains("general/type") Then
                ' This comparison is case-sensitive, unlike the Select branches below, which
                ' upper-case first. For example, "DO" becomes "2" and returns False, while "do" or
                ' "Do" becomes "0" and returns True.
                If String.Compare(p_strValue, "DO") <> 0 Then
                    p_strValue = "0"
                    Return True
                Else
                    p_strValue = "2"
                    Return False
                End If

            ElseIf p_strXmlPath.Contains("general/transaction_category") Then
                'call the test function 'm_TestCatSerie' for CIE and TRM LEVEL 
                If Not m_TestCatSerie(2, p_strLevel, p_oCmd, p_strValue) Then
                    ' The failure is reported according to level: "RM" raises ERROR2_RM_LEVEL and
                    ' any other level, including an empty one, raises ERROR1_TRM_LEVEL.
                    If String.Compare(p_strLevel, "RM") = 0 Then
                        RaiseComException(ERROR2_RM_LEVEL)
                    Else
                        RaiseComException(ERROR1_TRM_LEVEL)
                    End If
                End If
                ' p_strValue is not rewritten in this branch. The category text is only checked,
                ' and control reaches here when the check passes or RaiseComException returns.
                Return False

            ElseIf p_strXmlPath.Contains("transfer/payment_mode") Then
                ' ToUpper makes the lookup case-insensitive; for example, "check_be2" and
                ' "Check_BE2" both become "6". The same pattern is used by every Select below.
                Select Case p_strValue.ToString.ToUpper
                    Case "STANDARD"
                        p_strValue = "1"
                    Case "CHECK"
                        p_strValue = "4"
                    Case "CHECK_BE1"
                        p_strValue = "5"
                    Case "CHECK_BE2"
                        p_strValue = "6"
                    Case "CHECK_BE3"
                        p_strValue = "7"
                    Case "CHECK_BE4"
                        p_strValue = "8"
                    Case "POSTASSIGNATION_BE1"
                        p_strValue = "9"
                    Case "POSTASSIGNATION_BE2"
                        p_strValue = "10"
                    Case "POSTASSIGNATION_BE3"
                        p_strValue = "11"
                    Case "POSTASSIGNATION_BE4"
                        p_strValue = "12"
                    Case "HOLD"
                        p_strValue = "13"
                    ' An empty payment mode is left as the empty string, so it stays
                    ' distinguishable from the "10000" given to unknown modes.
                    Case ""
                        'DO NOTHING
                    Case Else
                        ' Any text not in the list becomes "10000", for example "WIRE". The same
                        ' fallback is used by the other coded fields, except payment_advice/mode.
                        p_strValue = "10000"
                End Select
                Return False

            ElseIf p_strXmlPath.Contains("transfer/fees_imputation") Then
                ' Fees imputation codes have no entry for "4". Blank input stays blank and
                ' unlisted input becomes "10000".
                Select Case p_strValue.ToString.ToUpper
                    Case "PAYOR"
                        p_strValue = "1"
                    Case "PAYEE"
                        p_strValue = "2"
                    Case "SHARED"
                        p_strValue = "3"
                    Case "SLEV"
                        p_strValue = "5"
                    Case ""
                        'DO NOTHING
                    Case Else
                        p_strValue = "10000"
                End Select
                Return False

            ElseIf p_strXmlPath.Contains("transfer/finality") Then
                ' Finality codes run from 0 to 24 for the named purposes and from 30 to 42 for the
                ' four-letter purpose codes. Because the match is by upper-cased text,
                ' "gas/electricity" maps to "7".
                Select Case p_strValue.ToString.ToUpper
                    Case "STANDARD"
                        p_strValue = "0"
                    Case "SALARY"
                        p_strValue = "1"
                    Case "SUPPLIER"
                        p_strValue = "2"
                    Case "PENSION"
                        p_strValue = "3"
                    Case "WATER"
                        p_strValue = "4"
                    Case "GAS"
                        p_strValue = "5"
                    Case "ELECTRICITY"
                        p_strValue = "6"
                    Case "GAS/ELECTRICITY"
                        p_strValue = "7"
                    Case "PHONE"
                        p_strValue = "8"
                    Case "TELEX"
                        p_strValue = "9"
                    Case "RENT"
                        p_strValue = "10"
                    Case "OTHERS"
                        p_strValue = "11"
                    Case "FAMILY_ALLOWANCE"
                        p_strValue = "12"
                    Case "SUBSTITUTE_INCOME"
                        p_strValue = "13"
                    Case "AUTHORITIES_PAYMENT"
                        p_strValue = "14"
                    Case "SOCIAL_MINISTRY1"
                        p_strValue = "15"
                    Case "SOCIAL_MINISTRY2"
                        p_strValue = "16"
                    Case "EXPENSE_ACCOUNT"
                        p_strValue = "17"
                    Case "REIMB_ELECTRICITY"
                        p_strValue = "18"
                    Case "REIMB_VTA"
                        p_strValue = "19"
                    Case "HOUSE_INCOME"
                        p_strValue = "20"
                    Case "EXCHANGE_TRANSACTION"
                        p_strValue = "21"
                    Case "GOODS_PURCHASE"
                        p_strValue = "22"
                    Case "CAPITAL_RETIREMENT"
                        p_strValue = "23"
                    Case "SERVICES_PURCHASE"
                        p_strValue = "24"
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
                    Case ""
                        'DO NOTHING
                    Case Else
                        p_strValue = "10000"
                End Select
                Return False

            ElseIf p_strXmlPath.Contains("transfer/invoices_nb") Then
                ' An absent invoice count is stored as "0", and any other text, numeric or not,
                ' passes through unchanged. The four instructions flags below follow the same
                ' rule.
                If String.IsNullOrEmpty(p_strValue) Then
                    p_strValue = "0"
                End If
                Return False

            ElseIf p_strXmlPath.Contains("instructions/net_settlement") Then
                If String.IsNullOrEmpty(p_strValue) Then
                    p_strValue = "0"
                End If
                Return False

            ElseIf p_strXmlPath.Contains("instructions/rtgs") Then
                If String.IsNullOrEmpty(p_strValue) Then
                    p_strValue = "0"
                End If
                Return False

            ElseIf p_strXmlPath.Contains("instructions/intra_company") Then
                If String.IsNullOrEmpty(p_strValue) Then
                    p_strValue = "0"
                End If
                Return False

            ElseIf p_strXmlPath.Contains("instructions/priority") Then
                If String.IsNullOrEmpty(p_strValue) Then
                    p_strValue = "0"
                End If
                Return False

            ElseIf p_strXmlPath.Contains("instructions/to_beneficiary/notice_mode") Then
                ' Beneficiary and beneficiary-bank notice modes share the same table, so a change
                ' to one list normally needs the same change in the other branch. The two paths
                ' differ only by "_bank", so neither one contains the other and the order between
                ' them is not significant.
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
                        'DO NOTHING
                    Case Else
                        p_strValue = "10000"
                End Select
                Return False

            ElseIf p_strXmlPath.Contains("instructions/to_beneficiary_bank/notice_mode") Then
                ' This branch uses the same five codes as the beneficiary branch above; blank
                ' stays blank and unknown input becomes "10000".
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
                        'DO NOTHING
                    Case Else
                        p_strValue = "10000"
                End Select
                Return False

            ElseIf p_strXmlPath.Contains("declaration/direct_declaration") Then
                ' This branch has no Return statement, so execution leaves the If chain and the
                ' function ends, returning the Boolean default False, just as the other branches
                ' do explicitly.
                If String.IsNullOrEmpty(p_strValue) Then
                    p_strValue = "0"
                End If

            ElseIf p_strXmlPath.Contains("payee/identification/other_identifier_type") Then
                ' Unlike most coded fields, an empty identifier type becomes "0" rather than
                ' staying blank. This list skips codes 12 to 14 and 21 to 34, so bank-only types
                ' such as "BLZCODE" become "10000" here.
                Select Case p_strValue.ToString.ToUpper
                    Case ""
                        p_strValue = "0"
                    Case "BE"
                        p_strValue = "1"
                    Case "DUNS"
                        p_strValue = "2"
                    Case "GB"
                        p_strValue = "3"
                    Case "ISO"
                        p_strValue = "4"
                    Case "SIREN"
                        p_strValue = "5"
                    Case "ZZZ"
                        p_strValue = "6"
                    Case "NIF"
                        p_strValue = "7"
                    Case "ABA"
                        p_strValue = "8"
                    Case "CHIPS"
                        p_strValue = "9"
                    Case "CHAPS"
                        p_strValue = "10"
                    Case "OTHER"
                        p_strValue = "11"
                    Case "SIA"
                        p_strValue = "15"
                    Case "ABI"
                        p_strValue = "16"
                    Case "MATRICOLA"
                        p_strValue = "17"
                    Case "CODFISCALE"
                        p_strValue = "18"
                    Case "CODCLIENTE"
                        p_strValue = "19"
                    Case "CODFORNITORE"
                        p_strValue = "20"
                    Case "BEI"
                        p_strValue = "35"
                    Case "IBEI"
                        p_strValue = "36"
                    ' Every value not listed above falls through to "10000", including bank
                    ' identifier types that are valid only for payee_bank.
                    Case Else
                        p_strValue = "10000"
                End Select
                Return False

            ElseIf p_strXmlPath.Contains("payee/payee_bank/other_identifier_type") Then
                ' The payee-bank table is a superset of the payee identification table and keeps
                ' the same numbers for the shared entries; for example, "SIA" is "15" in both.
                ' Blank input becomes "0".
                Select Case p_strValue.ToString.ToUpper
                    Case ""
                        p_strValue = "0"
                    Case "BE"
                        p_strValue = "1"
                    Case "DUNS"
                        p_strValue = "2"
                    Case "GB"
                        p_strValue = "3"
                    Case "ISO"
                        p_strValue = "4"
                    Case "SIREN"
                        p_strValue = "5"
                    Case "ZZZ"
                        p_strValue = "6"
                    Case "NIF"
                        p_strValue = "7"
                    Case "ABA"
                        p_strValue = "8"
                    Case "CHIPS"
                        p_strValue = "9"
                    Case "CHAPS"
                        p_strValue = "10"
                    Case "OTHER"
                        p_strValue = "11"
                    Case "BLZCODE"
                        p_strValue = "12"
                    Case "SORTCODE"
                        p_strValue = "13"
                    Case "NUMCLEARING"
                        p_strValue = "14"
                    Case "SIA"
                        p_strValue = "15"
                    Case "ABI"
                        p_strValue = "16"
                    Case "MATRICOLA"
                        p_strValue = "17"
                    Case "CODFISCALE"
                        p_strValue = "18"
                    Case "CODCLIENTE"
                        p_strValue = "19"
                    Case "CODFORNITORE"
                        p_strValue = "20"
                    Case "NIE"
                        p_strValue = "21"
                    Case "FEDWIRE"
                        p_strValue = "22"
                    Case "CODBKFR"
                        p_strValue = "23"
                    Case "NUMCLEARINGSE"
                        p_strValue = "24"
                    Case "CODBKIT"
                        p_strValue = "25"
                    Case "CODBKNO"
                        p_strValue = "26"
                    Case "CODBKFI"
                        p_strValue = "27"
                    Case "CODBKDK"
                        p_strValue = "28"
                    Case "BLZCODEAT"
                        p_strValue = "29"
                    Case "CODBKNL"
                        p_strValue = "30"
                    Case "CODBKPT"
                        p_strValue = "31"
                    Case "NUMCLEARINGPT"
                        p_strValue = "32"
                    Case "CODBKES"
                        p_strValue = "33"
                    Case "CODBKCN"
                        p_strValue = "34"
                    Case Else
                        p_strValue = "10000"
                End Select
                Return False

            ElseIf p_strXmlPath.Contains("payment_advice/mode") Then
                ' Payment advice mode has no "10000" fallback: both an empty value and an unknown
                ' one such as "SMS" become "0".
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
                    ' Because this Case Else also absorbs the empty string, an empty mode and an
                    ' unknown mode cannot be told apart after the call.
                    Case Else
                        p_strValue = "0"
                End Select
                Return False

            ElseIf p_strXmlPath.Contains("payment_advice/hold_information/address") Then 'in one string we have all 4 fields & they are separated by par("'",')
                ' An empty or Nothing address is left untouched. Otherwise the value is rewritten
                ' into a fragment of two SQL N-string literals separated by a comma.
                If Not String.IsNullOrEmpty(p_strValue) Then
                    ' Values shorter than 70 characters fill only the first literal, and the
                    ' second becomes null. For example, a 30-character address gives N'<30
                    ' chars>',null after each embedded single quote is doubled.
                    If p_strValue.Length < 70 Then
                        p_strValue = "N'" & p_strValue.Substring(0, p_strValue.Length).Replace("'", "''") & "',null"
                    Else
                        ' Values of 70 characters or more are cut at character 70. A 75-character
                        ' value gives the first 70 in the first literal and the last 5 in the
                        ' second. A value of exactly 70 characters yields an empty second literal
                        ' N'' rather than null. The quotes are doubled after cutting, so the limit
                        ' counts source characters, not escaped ones.
                        p_strValue = "N'" & p_strValue.Substring(0, 70).Replace("'", "''") & "',N'" & p_strValue.Substring(70).Replace("'", "''") & "'"
                    End If

                End If
                Return False

            ElseIf p_strXmlPath.Contains("instructions/submission_code") Then
                If String.IsNullOrEmpty(p_strValue) Then
                    p_strValue = "0"
                End If
                Return False

            ElseIf p_strXmlPath.Contains("declaration/vat_status") Then
                ' VAT status codes run from 1 to 6 in list order. Blank stays blank and unlisted
                ' text becomes "10000".
                Select Case p_strValue.ToString.ToUpper
                    Case "INCLUDED"
                        p_strValue = "1"
                    Case "NONAPP"
                        p_strValue = "2"
                    Case "PAIDSEP"
                        p_strValue = "3"
                    Case "0INC"
                        p_strValue = "4"
                    Case "10INC"
                        p_strValue = "5"
                    Case "18INC"
                        p_strValue = "6"
                    Case ""
                        'do nothing
                    Case Else
                        p_strValue = "10000"
                End Select
                Return False

            Else
                ' Paths that match no rule leave p_strValue exactly as passed and return False.
                Return False
            End If

        Catch ex As Exception
            ' The stack trace is added inside an HTML comment marker only while WriteStackTrace is
            ' still False. The flag is then set, so later failures report just the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[1008]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[1008]" & ex.Message)
            End If
            ' If RaiseComException returns instead of throwing, Return Nothing in this Boolean
            ' function yields False.
            Return Nothing
        End Try

    End Function

#End Region

End Class
