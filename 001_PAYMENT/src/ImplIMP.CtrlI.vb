' Applies per-field transcoding and integrity checks to values read from XML payment data. m_CtrlI
' picks a handler from the record type tag, and that handler rewrites the ByRef value in place
' according to the XML path it came from. The beneficiary handler turns textual identifier,
' account and operation types into numeric codes and puts an SQL space expression in place of an
' empty identification code. It also converts IBAN-shaped local account identifiers through
' ExtractSbeAccountFromIBAN into unmanaged memory. Errors go to RaiseComException with a bracketed
' numeric tag, and the shared WriteStackTrace flag lets only the first reported error carry its
' stack trace.
Imports System.Runtime.InteropServices
Imports ADODB
Imports COMMONPAY

Partial Public Class ImplIMP
    Inherits BASE

    '-------------------------------------------------------------------------------
    'Fonction   : m_CtrlI
    'Date       : 14/06/2002
    'Objet      : Effectuer des transcodifications et des controles d'integrité
    '-------------------------------------------------------------------------------
    Private Function m_CtrlI(ByVal p_strXmlPath As String, ByRef p_strValue As String, ByRef p_oCmd As Command, ByVal p_strVirType As String, ByVal p_strLevel As String) As Boolean
        Try
            ' String.Compare with no options is case-sensitive, so only the exact lower-case tags
            ' select a handler; any other tag leaves p_strValue unchanged and the function returns
            ' the default False.
            If (String.Compare(p_strVirType, "vts") = 0) Then
                m_CtrlI = m_CtrlI_vts(p_strXmlPath, p_strValue, p_oCmd, p_strLevel)
            ElseIf (String.Compare(p_strVirType, "vdom") = 0) Then
                m_CtrlI = m_CtrlI_vdom(p_strXmlPath, p_strValue, p_oCmd, p_strLevel)
            ElseIf (String.Compare(p_strVirType, "vint") = 0) Then
                m_CtrlI = m_CtrlI_vint(p_strXmlPath, p_strValue, p_oCmd, p_strLevel)
            ElseIf (String.Compare(p_strVirType, "vcom") = 0) Then
                m_CtrlI = m_CtrlI_vcom(p_strXmlPath, p_strValue, p_oCmd, p_strLevel)
            ElseIf (String.Compare(p_strVirType, "chq") = 0) Then
                m_CtrlI = m_CtrlI_chq(p_strXmlPath, p_strValue, p_oCmd, p_strLevel)
            ElseIf (String.Compare(p_strVirType, "prelev") = 0) Then
                m_CtrlI = m_CtrlI_prelev(p_strXmlPath, p_strValue, p_oCmd, p_strLevel)
            ElseIf (String.Compare(p_strVirType, "benef") = 0) Then
                ' Unlike the other handlers, the benef handler is not given p_strLevel.
                m_CtrlI = m_CtrlI_beneffromvirimp(p_strXmlPath, p_strValue, p_oCmd)
            ElseIf (String.Compare(p_strVirType, "op") = 0) Then
                m_CtrlI = m_CtrlI_op(p_strXmlPath, p_strValue, p_oCmd, p_strLevel)
            End If
        Catch e As Exception
            ' WriteStackTrace is state kept across calls: the first error raised after it is
            ' cleared includes the stack trace inside an HTML-style comment, and later errors
            ' carry only the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[1006]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[1006]" & e.Message)
            End If
        End Try
    End Function

    '-------------------------------------------------------------------------------
    'Fonction   : m_CtrlI_beneffromvirimp
    'Date       : 09/04/2015
    'Objet      : Effectuer des transcodifications
    '-------------------------------------------------------------------------------
    Private Function m_CtrlI_beneffromvirimp(ByVal p_strXmlPath As String, ByRef p_strValue As String, ByRef p_oCmd As Command) As Boolean
        Dim Res As Integer
        ' RIB starts at IntPtr.Zero so that the Finally block can tell whether unmanaged memory
        ' was actually allocated.
        Dim RIB As IntPtr = IntPtr.Zero
        Try
            ' Branches are tested in order by substring match on the path, so the first fragment
            ' found wins. Every path returns False, so the caller must read the transcoded result
            ' from the ByRef p_strValue.
            If p_strXmlPath.Contains("identification/other_identifier_type") Then
                ' Transcodification Tcd_identification_other_identifier_type
                Select Case (p_strValue.ToString().ToUpper())
                    ' An absent field is encoded as 0, not as an error.
                    Case ""                                     ' Champ Absent
                        p_strValue = "0"
                    Case "BE"                                   ' Belgium National
                        p_strValue = "1"
                    Case "DUNS"                                 ' Database Universal
                        p_strValue = "2"
                    Case "GB"                                   ' UK Clearing
                        p_strValue = "3"
                    Case "ISO"                                  ' SWIFT fixe etait 5
                        p_strValue = "4"
                    Case "SIREN"                                ' SIREN
                        p_strValue = "5"
                    Case "ZZZ"                                  ' Chaps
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
                    Case "NIE"
                        p_strValue = "21"
                    Case "BEI"
                        p_strValue = "35"
                    Case "IBEI"
                        p_strValue = "36"
                    Case "CUC"
                        p_strValue = "47" 'Clearing chips UK
                    Case "VATNUMBER"
                        p_strValue = "48"
                    Case "TAXCODE"
                        p_strValue = "49"
                    ' An unknown code does not raise; it is turned into 10000, and the check is
                    ' left to whatever reads the value later.
                    Case Else
                        p_strValue = "10000"        ' Erreur de Transcodification
                End Select
                Return False
            ElseIf (p_strXmlPath.Contains("payee_bank/other_identifier_type") Or p_strXmlPath.Contains("payor_bank/other_identifier_type")) Then
                ' Transcodification Tcd_payee_bank_other_identifier_type
                Select Case (p_strValue.ToString().ToUpper())
                    Case ""                                     ' Champ Absent
                        p_strValue = "0"
                    Case "BE"                                   ' Belgium National
                        p_strValue = "1"
                    Case "DUNS"                                 ' Database Universal
                        p_strValue = "2"
                    Case "GB"                                   ' UK Clearing
                        p_strValue = "3"
                    Case "ISO"                                  ' SWIFT fixe etait 5
                        p_strValue = "4"
                    Case "SIREN"                                ' SIREN
                        p_strValue = "5"
                    Case "ZZZ"                                  ' Chaps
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
                    ' The bank table reuses codes 0 to 11 and 15 to 21 from the party table and
                    ' adds clearing codes such as BLZCODE = 12, so the same text maps to the same
                    ' number in both tables.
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
                    ' Les codifications suivantes sont spécifiques à Chaps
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
                    Case "BSB"
                        p_strValue = "37"
                    Case "CANPAYRTG"
                        p_strValue = "38"
                    Case "HEBIC"
                        p_strValue = "39"
                    Case "BKCDHK"
                        p_strValue = "40"
                    Case "NSC"
                        p_strValue = "41"
                    Case "IFCS"
                        p_strValue = "42"
                    Case "NZBKCD"
                        p_strValue = "43"
                    Case "KNR"
                        p_strValue = "44"
                    Case "RUBKCD"
                        p_strValue = "45"
                    Case "CHIPSUNID"
                        p_strValue = "46"
                    Case Else
                        p_strValue = "10000"                   ' Erreur de Transcodification
                End Select
                Return False
            ElseIf (p_strXmlPath.Contains("payee_account/identifier_type") Or p_strXmlPath.Contains("payor_account/identifier_type")) Then
                ' Transcodification Tcd_payee_account_identifier_type
                Select Case (p_strValue.ToString().ToUpper())
                    ' Only these three account types are accepted. Unlike the other tables, an
                    ' empty value is not mapped and falls through to 10000.
                    Case "LOCAL"
                        p_strValue = "0"
                    Case "IBAN"
                        p_strValue = "1"
                    Case "BBAN"
                        p_strValue = "2"
                    Case Else
                        p_strValue = "10000"
                End Select
                Return False
            ElseIf p_strXmlPath.Contains("payee/identification/identification_code") Then
                ' Only an empty or Nothing identification code is replaced. A non-empty one passes
                ' through unchanged, and this branch has no Return, so it reaches the default
                ' False.
                If String.IsNullOrEmpty(p_strValue) Then
                    ' Appliquer le Group SWIFT Police 
                    p_strValue = "{fn SPACE(1)}"
                End If
            ElseIf (p_strXmlPath.Contains("payee/type") Or p_strXmlPath.Contains("payor/type")) Then
                ' Transcodification Tcd_op_extend_type 
                Select Case (p_strValue.ToString().ToUpper())
                    Case "CREDIT"
                        p_strValue = "1"
                    Case "DEBIT"
                        p_strValue = "2"
                    Case "CREDIT AND DEBIT"
                        p_strValue = "3"
                    ' An empty type is treated the same as "CREDIT AND DEBIT" and gets 3.
                    Case ""
                        p_strValue = "3"
                    Case Else
                        p_strValue = "10000"                   ' Erreur de Transcodification
                End Select
                Return False
            ElseIf (p_strXmlPath.Contains("payee/payee_account/local_account_identifier") Or p_strXmlPath.Contains("payor/payor_account/local_account_identifier")) Then
                ' Cas 4025823                
                If (p_strValue.Length = 16 AndAlso String.Compare(p_strValue.Substring(0, 2), "BE") = 0) OrElse
                            (p_strValue.Length = 21 AndAlso String.Compare(p_strValue.Substring(0, 2), "CH") = 0) OrElse
                            (p_strValue.Length = 24 AndAlso String.Compare(p_strValue.Substring(0, 2), "CZ") = 0) OrElse
                            (p_strValue.Length = 22 AndAlso String.Compare(p_strValue.Substring(0, 2), "DE") = 0) OrElse
                            (p_strValue.Length = 24 AndAlso String.Compare(p_strValue.Substring(0, 2), "ES") = 0) OrElse
                            (p_strValue.Length = 27 AndAlso String.Compare(p_strValue.Substring(0, 2), "FR") = 0) OrElse
                            (p_strValue.Length = 22 AndAlso String.Compare(p_strValue.Substring(0, 2), "GB") = 0) OrElse
                            (p_strValue.Length = 22 AndAlso String.Compare(p_strValue.Substring(0, 2), "IE") = 0) OrElse
                            (p_strValue.Length = 27 AndAlso String.Compare(p_strValue.Substring(0, 2), "IT") = 0) OrElse
                            (p_strValue.Length = 18 AndAlso String.Compare(p_strValue.Substring(0, 2), "NL") = 0) Then
                    ' The buffer gets one byte per input character and is zeroed. The size passed
                    ' to the call is one less than the buffer, so the last byte stays zero and
                    ' PtrToStringAnsi finds a terminator as long as the call keeps to that size.
                    ' For example, a 27-character FR value gets a 27-byte buffer with 26 writable
                    ' bytes.
                    RIB = Marshal.AllocHGlobal(p_strValue.Length)
                    ZeroMemory(RIB, CUInt(p_strValue.Length))
                    Res = ExtractSbeAccountFromIBAN(p_strValue, RIB, p_strValue.Length - 1, IntPtr.Zero, 0, IntPtr.Zero, 0)
                    ' A zero result means the buffer holds the converted account, which replaces
                    ' the IBAN in p_strValue.
                    If (Res = 0) Then ' Ok transcodif possible
                        p_strValue = Marshal.PtrToStringAnsi(RIB)
                    Else
                        ' A non-zero result code is appended to ERROR5 and reported; p_strValue
                        ' keeps the original IBAN.
                        RaiseComException(ERROR5 & Res)
                    End If
                End If
                ' Values that match none of the listed country prefix and length pairs, such as a
                ' 20-character FR value, reach this point unchanged. AndAlso checks the length
                ' before Substring, so empty or short values never throw there.
                Return False
            End If
        Catch e As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[1011]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[1011]" & e.Message)
            End If
            ' This keeps the False result even if RaiseComException returns instead of throwing.
            Return False
        Finally
            ' The Finally block frees the unmanaged buffer on every exit, including after an
            ' error, and only when it was allocated.
            If RIB <> IntPtr.Zero Then
                Marshal.FreeHGlobal(RIB)
            End If
        End Try
    End Function

End Class
