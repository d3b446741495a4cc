' Exposes helper routines of COMMONPAY.TOOLS to COM clients through _TOOLS. Each method forwards
' its arguments to an inherited routine and returns that routine's result. Unlike the other
' PAYMENT sub-objects, it holds no settings: PAYMENT.TOOLS creates it without assigning anything,
' so each data source name, entity or country a routine needs comes in with the call. Only IBANKey
' adds logic of its own, by choosing which BIC to forward.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
<ClassInterfaceAttribute(ClassInterfaceType.None), _
Guid("6CAD204F-D380-41af-9A8C-3D1A5F92D941"), _
ProgId("PAYMENT.TOOLS")> _
Public Class TOOLS
    Inherits COMMONPAY.TOOLS
    Implements _TOOLS


    Public Function TextToBase64(p_strTxt As String) As String Implements _TOOLS.TextToBase64
        Return TxtToBase64(p_strTxt)
    End Function
    Public Function Base64ToText(p_strTxt As String) As String Implements _TOOLS.Base64ToText
        Return Base64ToTxt(p_strTxt)
    End Function


    ''' <summary>
    ''' RSADecrypt and PublicKeyInfos both take p_strCn and hand it unchanged to the base class.
    ''' </summary>
    Public Function RSADecrypt(p_strDataToDecrypt As String, p_strCn As String) As String Implements _TOOLS.RSADecrypt
        Return GetRSADecrypt(p_strDataToDecrypt, p_strCn)
    End Function
    Public Function PublicKeyInfos(p_strCn As String) As String Implements _TOOLS.PublicKeyInfos
        Return GetPublicKeyInfos(p_strCn)
    End Function


    ''' <summary>
    ''' _TOOLS callers see the name GetWhereClauseForOp, but the inherited GetCatTransPayClauseForOp
    ''' does the work, with the same five arguments in the same order.
    ''' </summary>
    Public Function GetWhereClauseForOp(ByVal p_strVirType As String,
                                       ByVal p_strTab As String,
                                       ByVal p_iCpType As Short,
                                       ByVal p_strCPEntityName As String,
                                       ByVal p_strEntityName As String) As String Implements _TOOLS.GetWhereClauseForOp

        Return GetCatTransPayClauseForOp(p_strVirType, p_strTab,
                                         p_iCpType,
                                         p_strCPEntityName,
                                         p_strEntityName)

    End Function

    ''' <summary>
    ''' p_iCpType and p_strCpName are ByRef, so the caller gets back whatever values GetCpTypeCpName
    ''' leaves in them. The data source name and entity name are plain inputs.
    ''' </summary>
    Public Sub GetCpTypeAndCpName(ByRef p_iCpType As Short, ByRef p_strCpName As String,
                            p_strDsn As String, p_strEntityName As String) Implements _TOOLS.GetCpTypeAndCpName
        GetCpTypeCpName(p_iCpType, p_strCpName, p_strDsn, p_strEntityName)
    End Sub

    ''' <summary>
    ''' DeductBic, ValidIbanIdBank and ValidCombiBicIban all take a data source name first and
    ''' forward it unchanged, together with the country code and account.
    ''' </summary>
    Public Function DeductBic(p_strDsn As String, p_strCountryCode As String, p_strCpteIban As String) As String Implements _TOOLS.DeductBic
        Return DeduireBic(p_strDsn, p_strCountryCode, p_strCpteIban)
    End Function

    Public Function ValidIbanIdBank(p_strDsn As String, p_strCountryCode As String, p_strCpteIban As String) As Boolean Implements _TOOLS.ValidIbanIdBank
        Return ValIbanIdBank(p_strDsn, p_strCountryCode, p_strCpteIban)
    End Function


    Public Function ValidCombiBicIban(p_strDsn As String, p_strCountryCode As String, p_strCpteIban As String, p_strBicCode As String) As Boolean Implements _TOOLS.ValidCombiBicIban
        Return ValCombiBicIban(p_strDsn, p_strCountryCode, p_strCpteIban, p_strBicCode)
    End Function


    Public Function IsDomesticPay(ByVal p_strDbAcctCountry As String, ByVal p_strCrAcctCountry As String,
                                  ByVal p_strAcctRules As String) As Boolean Implements _TOOLS.IsDomesticPay
        Return IsDomesticPayment(p_strDbAcctCountry, p_strCrAcctCountry, p_strAcctRules)
    End Function


    ''' <summary>
    ''' p_strBIC1 is used whenever it is neither Nothing nor empty; otherwise p_strBIC is used. So
    ''' BIC1 "" with BIC "X" forwards "X", while BIC1 " " counts as set and is forwarded. The chosen
    ''' BIC is the only difference between the two calls.
    ''' </summary>
    Public Function IBANKey(ByVal p_strAccount As String, ByVal p_strCountry As String, ByVal p_strBIC As String, ByVal p_strBIC1 As String) As String Implements _TOOLS.IBANKey
        Dim l_strIban As String = ""
        If Not String.IsNullOrEmpty(p_strBIC1) Then
            l_strIban = GetIBANKeyAccount(p_strAccount, p_strCountry, p_strBIC1)
        Else
            l_strIban = GetIBANKeyAccount(p_strAccount, p_strCountry, p_strBIC)
        End If
        Return l_strIban
    End Function


    Public Function GetTemporaryFileName(ByVal p_strDirectory As String, ByVal p_strPrefix As String, ByVal p_strExt As String) As String Implements _TOOLS.GetTemporaryFileName
        Return Get_TempFileName(p_strDirectory, p_strPrefix, p_strExt)
    End Function


    Public Function GetFinalFileNameFromIntermediaryFileName(ByVal p_strIntermediaryFileName As String, ByVal p_strDSNFI As String) As String Implements _TOOLS.GetFinalFileNameFromIntermediaryFileName
        Return GetFinalFileName_From_IntermediaryFileName(p_strIntermediaryFileName, p_strDSNFI)
    End Function

    Public Function GetLinkFileNameFromIntermediaryFileName(ByVal p_strIntermediaryFileName As String) As String Implements _TOOLS.GetLinkFileNameFromIntermediaryFileName
        Return GetLinkFileName_From_IntermediaryFileName(p_strIntermediaryFileName)
    End Function

    ''' <summary>
    ''' p_blnTime defaults to False when omitted. The date, locale number and flag are forwarded
    ''' unchanged.
    ''' </summary>
    Public Function GetDateForReport(p_dtDate As Date, p_iLocale As Integer, Optional p_blnTime As Boolean = False) As String Implements _TOOLS.GetDateForReport
        Dim l_strDate As String = GetDateForRpt(p_dtDate, p_iLocale, p_blnTime)
        Return l_strDate
    End Function

    Public Function GetIdToString(p_strId As String) As String Implements _TOOLS.GetIdToString
        Dim l_strId As String = GetIdToStr(p_strId)
        Return l_strId
    End Function
    Public Function GetStringToId(p_strW As String) As String Implements _TOOLS.GetStringToId
        Dim l_strId As String = GetStrToId(p_strW)
        Return l_strId
    End Function

    Public Function IsBicCodeMandatory(p_iValBicCtrl As Integer, p_strInter As String) As Boolean Implements _TOOLS.IsBicCodeMandatory
        Dim l_bln As Boolean
        l_bln = IsBicMandatory(p_iValBicCtrl, p_strInter)
        Return l_bln
    End Function

    ''' <summary>
    ''' SendNotification is a Sub, so the caller gets no result back from SendNotif.
    ''' </summary>
    Public Sub SendNotification(p_strNotifFile As String, p_strAttchFile As String) Implements _TOOLS.SendNotification
        SendNotif(p_strNotifFile, p_strAttchFile)
    End Sub

    ''' <summary>
    ''' p_blnDirtyRead and p_blnOnlySearch are ByRef, so the caller gets back the values
    ''' OptionViewList leaves in them.
    ''' </summary>
    Public Sub OptionViewLst(p_strSvc As String, p_strLst As String, p_strVpName As String, p_strDSNFI As String, ByRef p_blnDirtyRead As Boolean, ByRef p_blnOnlySearch As Boolean) Implements _TOOLS.OptionViewLst
        OptionViewList(p_strSvc, p_strLst, p_strVpName, p_strDSNFI, p_blnDirtyRead, p_blnOnlySearch)
    End Sub

    ''' <summary>
    ''' All four strings are forwarded unchanged, and the base routine's string result is returned
    ''' as is.
    ''' </summary>
    Public Function VerifySession(p_strUrl As String, p_strSageAuth As String, p_strSageUsr As String, p_strSageWkGrp As String) As String Implements _TOOLS.VerifySession
        Return VerifSession(p_strUrl, p_strSageAuth, p_strSageUsr, p_strSageWkGrp)
    End Function

End Class
