' Appends one rejected-beneficiary record to an open reject report as XML text. There are two
' overloads: one reads the beneficiary fields from an XPath navigator, the other from a Hashtable.
' Both write the same element sequence and raise the caller's reject count by one only when the
' record is finished. On any error they raise a [14005] error. The stack trace is added as an XML
' comment only while the shared WriteStackTrace flag is still False.
Option Strict Off
Option Explicit On

Imports System.Xml.XPath
Imports System.Data.SqlClient

Imports COMMONWEB.CommonBatch
Imports COMMONWEB.CommonSRV
Imports COMMONWEB.CommonWeb
Imports System
Imports System.Web.Mail

Imports System.Collections
Imports PAYMENT.Tools
Imports TRANSCODAGELib

Partial Public Class ImplIMP
    Inherits BASE

    ''' <summary>
    ''' Selects paths with "//", so it takes the first beneficiary anywhere in the document.
    ''' </summary>
    Private Sub m_BenefRptRej(ByRef p_objXmlDoc As XPathNavigator, ByRef p_hwdRptRejectFile As System.IO.StreamWriter, ByVal p_intI As Integer, ByVal p_strMotif As String, ByVal p_strErrDesc As String, ByRef p_iNbOfRej As Integer)
        Dim objNode As XPathNavigator = Nothing
        Try
            p_hwdRptRejectFile.WriteLine("<benef><item m=""{0}"" r=""{1}"">", p_strMotif.ToString(), p_intI.ToString())
            p_hwdRptRejectFile.WriteLine("<err><![CDATA[{0}]]></err>", p_strErrDesc.ToString())
            ' Even indexes get clsRqLstLight and odd ones clsRqLst; for example, 4 gives
            ' clsRqLstLight and 7 gives clsRqLst.
            If p_intI Mod 2 = 0 Then
                p_hwdRptRejectFile.WriteLine("<class>clsRqLstLight</class>")
            Else
                p_hwdRptRejectFile.WriteLine("<class>clsRqLst</class>")
            End If
            ' Identification code and name are required here: if either node is missing, .Value
            ' fails and control goes to the [14005] handler.
            p_hwdRptRejectFile.WriteLine("<b_name><![CDATA[{0}-{1}]]></b_name>", p_objXmlDoc.SelectSingleNode("//beneficiary_list/beneficiary/identification/identification_code").Value, p_objXmlDoc.SelectSingleNode("//beneficiary_list/beneficiary/identification/beneficiary_name").Value)
            ' Bank country and local account are optional and are written as "?" when their node
            ' is absent.
            objNode = p_objXmlDoc.SelectSingleNode("//beneficiary_list/beneficiary/beneficiary_bank/country_code")
            If objNode Is Nothing Then
                p_hwdRptRejectFile.WriteLine("<b_bank_country><![CDATA[?]]></b_bank_country>")
            Else
                p_hwdRptRejectFile.WriteLine("<b_bank_country><![CDATA[{0}]]></b_bank_country>", objNode.Value)
            End If
            objNode = p_objXmlDoc.SelectSingleNode("//beneficiary_list/beneficiary/beneficiary_account/local_account_identifier")
            If objNode Is Nothing Then
                p_hwdRptRejectFile.WriteLine("<b_rib><![CDATA[?]]></b_rib>")
            Else
                p_hwdRptRejectFile.WriteLine("<b_rib><![CDATA[{0}]]></b_rib>", objNode.Value)
            End If
            p_hwdRptRejectFile.WriteLine("</item></benef>")
            objNode = Nothing
            ' Counted only after the closing tags, so a record that fails partway is not counted,
            ' but its written lines stay in the file.
            p_iNbOfRej = p_iNbOfRej + 1
        Catch ex As Exception
            objNode = Nothing
            ' Sets the flag before raising, so only the first failure carries the stack trace.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[14005]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[14005]" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The Hashtable must hold BENEF_NAME, BENEF_LABEL, BENEF_BANK_COUNTRY and BENEF_RIB; a missing
    ''' key yields Nothing, and its ToString call raises [14005].
    ''' </summary>
    Private Sub m_BenefRptRej(ByRef p_oHashBenefValue As Hashtable, ByRef p_hwdRptRejectFile As System.IO.StreamWriter, ByVal p_intI As Integer, ByVal p_strMotif As String, ByVal p_strErrDesc As String, ByRef p_iNbOfRej As Integer)
        Try
            p_hwdRptRejectFile.WriteLine("<benef><item m=""{0}"" r=""{1}"">", p_strMotif.ToString(), p_intI.ToString())
            p_hwdRptRejectFile.WriteLine("<err><![CDATA[{0}]]></err>", p_strErrDesc.ToString())
            If p_intI Mod 2 = 0 Then
                p_hwdRptRejectFile.WriteLine("<class>clsRqLstLight</class>")
            Else
                p_hwdRptRejectFile.WriteLine("<class>clsRqLst</class>")
            End If
            p_hwdRptRejectFile.WriteLine("<b_name><![CDATA[{0}-{1}]]></b_name>", p_oHashBenefValue("BENEF_NAME").ToString(), p_oHashBenefValue("BENEF_LABEL").ToString())
            p_hwdRptRejectFile.WriteLine("<b_bank_country><![CDATA[{0}]]></b_bank_country>", p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString())
            p_hwdRptRejectFile.WriteLine("<b_rib><![CDATA[{0}]]></b_rib>", p_oHashBenefValue("BENEF_RIB").ToString())
            p_hwdRptRejectFile.WriteLine("</item></benef>")
            p_iNbOfRej = p_iNbOfRej + 1
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[14005]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[14005]" & ex.Message)
            End If
        End Try
    End Sub
End Class
