Option Strict Off
Option Explicit On

Imports System.Xml
Imports ADODB
Imports System.Text
Imports System.Xml.Schema
Imports System.Xml.XPath
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.IO
Partial Public Class ImplIMP
	Inherits BASE

#Region "Private Declare"
#End Region

#Region "Private Function"
	'*******************************************************************************************************
	' PURPOSE: To structured Record value in Hashtables
	'*******************************************************************************************************
	Private Sub m_FormatRcdValue(ByRef p_objXPathNode As XPathNodeIterator, _
	  ByRef p_oHashBenefValue As Hashtable, _
	  ByRef p_oHashBenefType As Hashtable, _
	  ByVal p_strNameSpace As String, ByRef p_oManager As XmlNamespaceManager)

		Dim hGlobalCountryCode As IntPtr = IntPtr.Zero
		Dim hGlobalRib As IntPtr = IntPtr.Zero
		Dim strBinRib As String = ""
		Dim lRet As Integer

		Try

			' Add throws on a key that already exists, so a table already filled for an earlier
			' record has its values overwritten through the indexer instead. p_oHashBenefType
			' receives entries only in the Else branch, on the first call, and is left as it was
			' on later calls.
			If p_oHashBenefValue.Count > 0 Then
				p_oHashBenefValue("SOURCE") = "1"        'Voir FE
				p_oHashBenefValue("LOCAL_OR_CENTRAL") = ""
				p_oHashBenefValue("BENEF_NAME") = ""
				p_oHashBenefValue("BENEF_LABEL") = GetTagValue(p_strNameSpace & "UpdtdPtyAndAcctId/" & p_strNameSpace & "Pty/" & p_strNameSpace & "Nm", p_objXPathNode.Current, p_oManager)
				p_oHashBenefValue("VPNAME") = Entity_Name
				p_oHashBenefValue("BENEF_BIC_CODE") = GetTagValue(p_strNameSpace & "UpdtdPtyAndAcctId/" & p_strNameSpace & "Agt/" & p_strNameSpace & "FinInstnId/" & p_strNameSpace & "BICFI", p_objXPathNode.Current, p_oManager)
				p_oHashBenefValue("BENEF_RIB_TYPE") = "IBAN"
				p_oHashBenefValue("IBAN_KEY") = ""
				p_oHashBenefValue("BENEF_RIB") = GetTagValue(p_strNameSpace & "UpdtdPtyAndAcctId/" & p_strNameSpace & "Acct/" & p_strNameSpace & "IBAN", p_objXPathNode.Current, p_oManager)
				p_oHashBenefValue("BENEF_BANK_COUNTRY") = ""
				p_oHashBenefValue("VALIDTIERS") = ""
				p_oHashBenefValue("STATUS_VUNAME") = User_Name
				p_oHashBenefValue("STATUS_FULLVUNAME") = FullUser_Name
				p_oHashBenefValue("STATUS_ACTION") = ""
				p_oHashBenefValue("BENEFICIARY_GROUP") = ""
				p_oHashBenefValue("AVAILABLE_FOR") = ""
			Else
				' LOCAL_OR_CENTRAL, IBAN_KEY, BENEFICIARY_GROUP and AVAILABLE_FOR get a value here
				' but no entry in the type table.
				p_oHashBenefValue.Add("SOURCE", "1")        'Voir FE

				p_oHashBenefType.Add("SOURCE", "INTEGER")

				p_oHashBenefValue.Add("LOCAL_OR_CENTRAL", "")
				p_oHashBenefValue.Add("BENEF_NAME", "")
				p_oHashBenefType.Add("BENEF_NAME", "STRING")

				p_oHashBenefValue.Add("BENEF_LABEL", GetTagValue(p_strNameSpace & "UpdtdPtyAndAcctId/" & p_strNameSpace & "Pty/" & p_strNameSpace & "Nm", p_objXPathNode.Current, p_oManager))
				p_oHashBenefType.Add("BENEF_LABEL", "STRING")

				p_oHashBenefValue.Add("VPNAME", Entity_Name)
				p_oHashBenefType.Add("VPNAME", "STRING")

				p_oHashBenefValue.Add("BENEF_BIC_CODE", GetTagValue(p_strNameSpace & "UpdtdPtyAndAcctId/" & p_strNameSpace & "Agt/" & p_strNameSpace & "FinInstnId/" & p_strNameSpace & "BICFI", p_objXPathNode.Current, p_oManager))
				p_oHashBenefType.Add("BENEF_BIC_CODE", "STRING")

				p_oHashBenefValue.Add("BENEF_RIB_TYPE", "IBAN")
				p_oHashBenefType.Add("BENEF_RIB_TYPE", "INTEGER")

				p_oHashBenefValue.Add("IBAN_KEY", "")

				p_oHashBenefValue.Add("BENEF_RIB", GetTagValue(p_strNameSpace & "UpdtdPtyAndAcctId/" & p_strNameSpace & "Acct/" & p_strNameSpace & "IBAN", p_objXPathNode.Current, p_oManager))
				p_oHashBenefType.Add("BENEF_RIB", "STRING")

				p_oHashBenefValue.Add("BENEF_BANK_COUNTRY", "")
				p_oHashBenefType.Add("BENEF_BANK_COUNTRY", "STRING")

				p_oHashBenefValue.Add("VALIDTIERS", "")
				p_oHashBenefType.Add("VALIDTIERS", "INTEGER")

				p_oHashBenefValue.Add("STATUS_VUNAME", User_Name)
				p_oHashBenefType.Add("STATUS_VUNAME", "STRING")

				p_oHashBenefValue.Add("STATUS_FULLVUNAME", FullUser_Name)
				p_oHashBenefType.Add("STATUS_FULLVUNAME", "STRING")

				p_oHashBenefValue.Add("STATUS_ACTION", "")
				p_oHashBenefType.Add("STATUS_ACTION", "INTEGER")

				p_oHashBenefValue.Add("BENEFICIARY_GROUP", "")
				p_oHashBenefValue.Add("AVAILABLE_FOR", "")
			End If

			' The IBAN as read from the file. It stays unchanged in strBinRib even if BENEF_RIB is
			' replaced below, so the country and key set at the end come from the original text.
			strBinRib = p_oHashBenefValue("BENEF_RIB").ToString()

			' Only a value whose two-letter prefix and total length match one of these ten pairs
			' goes through ExtractSbeAccountFromIBAN, for example FR with 27 characters or NL with
			' 18. Any other value stays in BENEF_RIB as read.
			If ((strBinRib.Length = 16) AndAlso (String.Compare(strBinRib.Substring(0, 2), "BE") = 0)) OrElse _
			  ((strBinRib.Length = 21) AndAlso (String.Compare(strBinRib.Substring(0, 2), "CH") = 0)) OrElse _
			  ((strBinRib.Length = 24) AndAlso (String.Compare(strBinRib.Substring(0, 2), "CZ") = 0)) OrElse _
			  ((strBinRib.Length = 22) AndAlso (String.Compare(strBinRib.Substring(0, 2), "DE") = 0)) OrElse _
			  ((strBinRib.Length = 24) AndAlso (String.Compare(strBinRib.Substring(0, 2), "ES") = 0)) OrElse _
			  ((strBinRib.Length = 27) AndAlso (String.Compare(strBinRib.Substring(0, 2), "FR") = 0)) OrElse _
			  ((strBinRib.Length = 22) AndAlso (String.Compare(strBinRib.Substring(0, 2), "GB") = 0)) OrElse _
			  ((strBinRib.Length = 22) AndAlso (String.Compare(strBinRib.Substring(0, 2), "IE") = 0)) OrElse _
			  ((strBinRib.Length = 27) AndAlso (String.Compare(strBinRib.Substring(0, 2), "IT") = 0)) OrElse _
			  ((strBinRib.Length = 18) AndAlso (String.Compare(strBinRib.Substring(0, 2), "NL") = 0)) Then

				' The buffer is as long as the IBAN and zeroed first, and the call gets one byte
				' less as its third argument. If the call writes within that limit, the last byte
				' stays zero and PtrToStringAnsi finds the end of the string.
				hGlobalRib = Marshal.AllocHGlobal(strBinRib.Length)
				ZeroMemory(hGlobalRib, CType(strBinRib.Length, UInt32))

				lRet = ExtractSbeAccountFromIBAN(strBinRib, hGlobalRib, strBinRib.Length - 1, IntPtr.Zero, 0, IntPtr.Zero, 0)

				' Only a zero return is treated as success; any other code is reported with the
				' IBAN in the message.
				If lRet = 0 Then

					p_oHashBenefValue("BENEF_RIB") = Marshal.PtrToStringAnsi(hGlobalRib)

				Else
					'Erreur dans l'api sbextractsbeaccountfromiban
					RaiseComException(ERROR5 & lRet & " (" & strBinRib & ")")

				End If

			End If

			' For a value starting "FR76" the country is "FR" and IBAN_KEY is "76". A value
			' shorter than four characters makes Substring throw, and the Catch reports it as
			' error 14103.
			p_oHashBenefValue("BENEF_BANK_COUNTRY") = strBinRib.Substring(0, 2)
			p_oHashBenefValue("IBAN_KEY") = strBinRib.Substring(2, 2)

		Catch ex As Exception
			' WriteStackTrace is shared by all methods of the class. Only the first error raised
			' while it is False carries the stack trace inside an HTML comment; later errors carry
			' the message alone.
			If (Not WriteStackTrace) Then
				WriteStackTrace = True
				RaiseComException("[14103]" & ex.Message & "<!--" & ex.StackTrace & "-->")
			Else
				RaiseComException("[14103]" & ex.Message)
			End If
		Finally
			If (hGlobalCountryCode <> IntPtr.Zero) Then
				Marshal.FreeHGlobal(hGlobalCountryCode)
			End If
			' The unmanaged buffer is released on every exit path, including after a failed
			' extraction.
			If (hGlobalRib <> IntPtr.Zero) Then
				Marshal.FreeHGlobal(hGlobalRib)
			End If
			strBinRib = Nothing
		End Try

	End Sub


	''' <summary>
	''' Returns True only when exactly one BENEF row of the current entity carries the account
	''' extracted from p_strOriIban. It also returns True when the IBAN is outside the ten prefix
	''' and length pairs, in which case no lookup runs. Each rejection is written through
	''' m_BenefRptRej with a reason code and p_iNbOfRej, and the function returns False.
	''' </summary>
	Private Function m_FindRcdBenefCode(ByRef p_oCmd As Command, ByVal p_strOriIban As String, _
	  ByRef p_strBenefName As String, ByVal p_intI As Integer, _
	  ByRef p_oHashBenefValue As Hashtable, _
	  ByRef p_hwdRptRejectFile As StreamWriter, ByRef p_iNbOfRej As Integer, _
	  ByVal p_strIdMess As String, ByVal p_strNumCpte As String, ByVal p_strIdMod As String) As Boolean

		Dim strSQL As New StringBuilder("", 1024)
		Dim recResult As Recordset = Nothing
		Dim hGlobalRibSbe As IntPtr = IntPtr.Zero
		Dim lRet As Integer
		Dim strRibSbe As String = ""
		Dim iResCount As Integer = 0
		Dim iCol As Integer = 0
		Dim strBenefName As New StringBuilder("", 256)

		' The function variable is preset to False, so every early Return below reports a
		' rejection.
		m_FindRcdBenefCode = False

		Try

			' These are the same ten pairs as in m_FormatRcdValue, so the account looked up here
			' is extracted the same way as the BENEF_RIB stored there.
			If ((p_strOriIban.Length = 16) AndAlso (String.Compare(p_strOriIban.Substring(0, 2), "BE") = 0)) OrElse _
			  ((p_strOriIban.Length = 21) AndAlso (String.Compare(p_strOriIban.Substring(0, 2), "CH") = 0)) OrElse _
			  ((p_strOriIban.Length = 24) AndAlso (String.Compare(p_strOriIban.Substring(0, 2), "CZ") = 0)) OrElse _
			  ((p_strOriIban.Length = 22) AndAlso (String.Compare(p_strOriIban.Substring(0, 2), "DE") = 0)) OrElse _
			  ((p_strOriIban.Length = 24) AndAlso (String.Compare(p_strOriIban.Substring(0, 2), "ES") = 0)) OrElse _
			  ((p_strOriIban.Length = 27) AndAlso (String.Compare(p_strOriIban.Substring(0, 2), "FR") = 0)) OrElse _
			  ((p_strOriIban.Length = 22) AndAlso (String.Compare(p_strOriIban.Substring(0, 2), "GB") = 0)) OrElse _
			  ((p_strOriIban.Length = 22) AndAlso (String.Compare(p_strOriIban.Substring(0, 2), "IE") = 0)) OrElse _
			  ((p_strOriIban.Length = 27) AndAlso (String.Compare(p_strOriIban.Substring(0, 2), "IT") = 0)) OrElse _
			  ((p_strOriIban.Length = 18) AndAlso (String.Compare(p_strOriIban.Substring(0, 2), "NL") = 0)) Then

				hGlobalRibSbe = Marshal.AllocHGlobal(p_strOriIban.Length)
				ZeroMemory(hGlobalRibSbe, CType(p_strOriIban.Length, UInt32))

				lRet = ExtractSbeAccountFromIBAN(p_strOriIban, hGlobalRibSbe, p_strOriIban.Length - 1, IntPtr.Zero, 0, IntPtr.Zero, 0)

				If lRet = 0 Then

					' A BENEF_ASISR row with the same message id, account number and modification
					' id for this entity means the beneficiary was already modified from this
					' file. The record is then rejected with that row's beneficiary name.
					strSQL.Append("SELECT BENEF_NAME FROM BENEF_ASISR WHERE IDMESS = N'")
					strSQL.Append(p_strIdMess.Replace("'", "''"))
					strSQL.Append("' AND  NUMCPTE = N'")
					strSQL.Append(p_strNumCpte.Replace("'", "''"))
					strSQL.Append("' AND IDMODIF = N'")
					strSQL.Append(p_strIdMod.Replace("'", "''"))
					strSQL.Append("' AND VPNAME = '")
					strSQL.Append(Entity_Name.Replace("'", "''"))
					strSQL.Append("'")

					p_oCmd.CommandText = strSQL.ToString()
					strSQL.Remove(0, strSQL.Length)

					recResult = p_oCmd.Execute()

					If recResult.EOF = False Then

						strBenefName.Append(recResult.Fields("BENEF_NAME").Value.ToString())
						recResult.Close()
						recResult = Nothing

						' LE TIERS EST DEJA MODIFIE DANS LE FICHIER
						m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_RCD_DEJ_MAJ_TIERS", strBenefName.ToString, p_iNbOfRej)
						Return m_FindRcdBenefCode
					Else
						recResult.Close()
						recResult = Nothing
					End If

					' The extracted account, not the IBAN itself, is compared with BENEF_RIB.
					strRibSbe = Marshal.PtrToStringAnsi(hGlobalRibSbe)

					strSQL.Append("SELECT * FROM BENEF WHERE VPNAME = '")
					strSQL.Append(Entity_Name.Replace("'", "''"))
					strSQL.Append("' AND BENEF_RIB = N'")
					strSQL.Append(strRibSbe.Replace("'", "''"))
					strSQL.Append("'")

					p_oCmd.CommandText = strSQL.ToString()
					strSQL.Remove(0, strSQL.Length)

					recResult = p_oCmd.Execute()

					' p_strBenefName ends up holding the name from the last row read, while
					' strBenefName collects every name for the rejection text.
					While recResult.EOF = False

						p_strBenefName = recResult.Fields("BENEF_NAME").Value.ToString()

						' Only the first row shapes p_oHashBenefValue. Each BENEF column missing
						' from the table is added empty, and each present column outside the
						' sixteen keys set by m_FormatRcdValue is reset to empty. The result:
						' those sixteen values survive, and every other BENEF column has a key.
						If iResCount = 0 Then

							For iCol = 0 To recResult.Fields.Count - 1
								If p_oHashBenefValue.ContainsKey(recResult.Fields(iCol).Name.ToUpper()) = False Then
									p_oHashBenefValue.Add(recResult.Fields(iCol).Name.ToUpper(), "")
								ElseIf (String.Compare(recResult.Fields(iCol).Name.ToUpper(), "SOURCE") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "LOCAL_OR_CENTRAL") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "BENEF_NAME") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "BENEF_LABEL") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "VPNAME") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "BENEF_BIC_CODE") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "BENEF_RIB_TYPE") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "IBAN_KEY") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "BENEF_RIB") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "BENEF_BANK_COUNTRY") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "VALIDTIERS") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "STATUS_VUNAME") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "STATUS_FULLVUNAME") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "STATUS_ACTION") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "BENEFICIARY_GROUP") <> 0) AndAlso
								(String.Compare(recResult.Fields(iCol).Name.ToUpper(), "AVAILABLE_FOR") <> 0) Then

									p_oHashBenefValue(recResult.Fields(iCol).Name.ToUpper()) = ""
								End If
							Next

						End If

						' Names are joined with commas: rows named A then B give "A,B", the text
						' reported with IDS_RCD_PLUS_TIERS.
						If String.IsNullOrEmpty(strBenefName.ToString()) Then
							strBenefName.Append(p_strBenefName)
						Else
							strBenefName.Append(",")
							strBenefName.Append(p_strBenefName)
						End If

						iResCount += 1
						recResult.MoveNext()
					End While

					recResult.Close()
					recResult = Nothing

					'LE TIERS N'EXISTE PAS DANS LA BASE 
					If iResCount = 0 Then
						' No BENEF row of this entity carries the account, so the record is
						' rejected with no name.
						m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_RCD_AUCUN_TIERS", "", p_iNbOfRej)
						Return m_FindRcdBenefCode
					End If

					'IL EXISTE PLUS D'UN TIERS DANS LA BASE 
					If iResCount > 1 Then
						' More than one row carries the account, so the beneficiary cannot be
						' chosen; all their names are reported.
						m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_RCD_PLUS_TIERS", strBenefName.ToString, p_iNbOfRej)
						Return m_FindRcdBenefCode
					End If

				Else
					'Erreur dans l'api sbextractsbeaccountfromiban
					RaiseComException(ERROR5 & lRet & " (" & p_strOriIban & ")")

				End If

			End If

			' IL EXISTE UN SEUL TIERS DANS LA BASE 
			' ON COMPLETE LA CODIFICATION DANS LA TABLE
			m_FindRcdBenefCode = True

		Catch ex As Exception

			' Closes a recordset left open when a query or a field read fails.
			FreeDbContext(recResult, Nothing, Nothing, 0)

			If (Not WriteStackTrace) Then
				WriteStackTrace = True
				RaiseComException("[14104]" & ex.Message & "<!--" & ex.StackTrace & "-->")
			Else
				RaiseComException("[14104]" & ex.Message)
			End If

		Finally
			' The extraction buffer is freed on every exit path.
			If (hGlobalRibSbe <> IntPtr.Zero) Then
				Marshal.FreeHGlobal(hGlobalRibSbe)
			End If
			strRibSbe = Nothing
			strBenefName = Nothing
		End Try

	End Function

	''' <summary>
	''' Writes one rejection entry for record p_intI to the reject report. The beneficiary's
	''' original name and IBAN come from the OrgnlPtyAndAcctId part of the Mod element, with
	''' p_strNameSpace before each step. p_iNbOfRej grows by one only after the whole entry has been
	''' written.
	''' </summary>
	Private Sub m_BeneRcdfRptRej(ByRef p_objXmlDoc As XPathNavigator, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_intI As Integer, _
	  ByVal p_strMotif As String, ByVal p_strErrDesc As String, ByRef p_iNbOfRej As Integer, ByVal p_strNameSpace As String, ByRef p_oManager As XmlNamespaceManager)

		Dim objNode As XPathNavigator = Nothing

		Try
			' Chr(60), Chr(34) and Chr(62) are "<", the double quote and ">". Reason "X" for
			' record 3 gives <benef><item m="X" r="3">.
			p_hwdRptRejectFile.WriteLine("<benef>" & Chr(60) _
			& "item m=" & Chr(34) & "{0}" & Chr(34) _
			& " r=" & Chr(34) & "{1}" & Chr(34) _
			& Chr(62), p_strMotif.ToString(), p_intI.ToString())

			p_hwdRptRejectFile.WriteLine("<err><![CDATA[{0}]]></err>", p_strErrDesc.ToString())

			' Even and odd record numbers get different classes, so consecutive entries alternate.
			If p_intI Mod 2 = 0 Then
				p_hwdRptRejectFile.WriteLine("<class>clsRqLstLight</class>")
			Else
				p_hwdRptRejectFile.WriteLine("<class>clsRqLst</class>")
			End If

			' If the name node is missing, SelectSingleNode returns Nothing and reading Value
			' throws. Control then goes to the Catch without counting the rejection.
			p_hwdRptRejectFile.WriteLine("<b_name><![CDATA[{0}]]></b_name>", p_objXmlDoc.SelectSingleNode("//" & p_strNameSpace & "Document/" & p_strNameSpace & "Mod/" & p_strNameSpace & "OrgnlPtyAndAcctId/" & p_strNameSpace & "Pty/" & p_strNameSpace & "Nm", p_oManager).Value)

			objNode = p_objXmlDoc.SelectSingleNode("//" & p_strNameSpace & "Document/" & p_strNameSpace & "Mod/" & p_strNameSpace & "OrgnlPtyAndAcctId/" & p_strNameSpace & "Acct/" & p_strNameSpace & "IBAN", p_oManager)

			' Without an IBAN node both fields show "?". An IBAN shorter than two characters gets
			' "?" as country but is still written in full.
			If objNode Is Nothing Then

				p_hwdRptRejectFile.WriteLine("<b_bank_country><![CDATA[?]]></b_bank_country><b_rib><![CDATA[?]]></b_rib>")

			Else

				p_hwdRptRejectFile.WriteLine("<b_bank_country><![CDATA[{0}]]></b_bank_country><b_rib><![CDATA[{1}]]></b_rib>", _
				If(objNode.Value.Length >= 2, objNode.Value.Substring(0, 2), "?"), objNode.Value)
			End If

			p_hwdRptRejectFile.WriteLine("</item></benef>")

			objNode = Nothing

			p_iNbOfRej += 1

		Catch ex As Exception

			objNode = Nothing

			If (Not WriteStackTrace) Then
				WriteStackTrace = True
				RaiseComException("[14105]" & ex.Message & "<!--" & ex.StackTrace & "-->")
			Else
				RaiseComException("[14005]" & ex.Message)
			End If

		End Try

	End Sub

	''' <summary>
	''' Finds the namespace prefix of the root Document element by scanning at most five lines of
	''' the file as plain text. The result keeps the colon: in "&lt;ns2:Document xmlns=...",
	''' ":Document " is at 4 and the last "&lt;" before it is at 0, so Substring(1, 4) gives "ns2:".
	''' An element with no prefix yields "", so callers can always build paths as prefix &amp;
	''' "Name".
	''' </summary>
	Private Function m_GetNameSpace(ByVal p_strFilePath As String) As String

		Dim strNameSpace As String = ""
		Dim readFile As StreamReader = New StreamReader(p_strFilePath)
		Dim i As Integer = 0
		Dim strReadLine As String = ""
		Dim iPos As Integer = 0

		Try

			While i < 5
				strReadLine = readFile.ReadLine()
				' The scan stops at the first line that contains "Document " after its first
				' character, or after five lines.
				If strReadLine.IndexOf("Document ") > 0 Then
					i = 5
					iPos = strReadLine.IndexOf(":Document ")
					If iPos > 0 Then
						strNameSpace = strReadLine.Substring(strReadLine.LastIndexOf("<", iPos) + 1, iPos - strReadLine.LastIndexOf("<", iPos))
					End If
				Else
					i = i + 1
				End If
			End While

		Catch ex As Exception
			If (Not WriteStackTrace) Then
				WriteStackTrace = True
				RaiseComException("[14016]" & ex.Message & "<!--" & ex.StackTrace & "-->")
			Else
				RaiseComException("[14016]" & ex.Message)
			End If

		Finally
			' The reader is closed on every exit path, including after an exception.
			If (Not readFile Is Nothing) Then
				readFile.Close()
				readFile.Dispose()
				readFile = Nothing
			End If
		End Try
		Return strNameSpace

	End Function


	''' <summary>
	''' Appends the text of every "name" element under the config node at p_strPath to p_strCol,
	''' separated by commas. Existing content is kept, so names A and B added to an empty builder
	''' give "A,B".
	''' </summary>
	Private Sub m_GetCol(ByVal p_strPath As String, ByRef p_strCol As StringBuilder)

		Dim objXmlReader As XmlReader
		Try
			objXmlReader = NavXmlImpConfigFile.SelectSingleNode(p_strPath).ReadSubtree

			While (objXmlReader.Read())
				If (String.Compare(objXmlReader.Name, "name") = 0) Then

					If String.IsNullOrEmpty(p_strCol.ToString()) Then
						p_strCol.Append(objXmlReader.ReadString())
					Else
						p_strCol.Append(",")
						p_strCol.Append(objXmlReader.ReadString())
					End If
				End If
			End While

			objXmlReader = Nothing

		Catch ex As Exception
			objXmlReader = Nothing
			If (Not WriteStackTrace) Then
				WriteStackTrace = True
				RaiseComException("[5002]" & ex.Message & "<!--" & ex.StackTrace & "-->")
			Else
				RaiseComException("[5002]" & ex.Message)
			End If
		End Try

	End Sub

	''' <summary>
	''' Looks up a mandate id from a value of the form reference$$creditor id, split at the first
	''' "$$". For example, "ABC$$12" queries REFERENCE 'ABC' and IDCREAN '12'. A match returns
	''' IDMANDAT and no match returns "0". A value without "$$" runs no query and returns "".
	''' </summary>
	Private Function m_GetMandateId(ByRef p_oCmd As Command, ByVal p_strValue As String) As String

		Dim strMandId As String = ""
		Dim recMand As New Recordset
		Dim strSQL As New StringBuilder("", 128)
		Dim iCol As Integer

		If p_strValue.Contains("$$") Then

			iCol = p_strValue.IndexOf("$$")

			strSQL.Append("SELECT IDMANDAT FROM MANDAT WHERE REFERENCE = N'")
			strSQL.Append(p_strValue.Substring(0, iCol).Replace("'", "''"))
			strSQL.Append("' AND IDCREAN = N'")
			strSQL.Append(p_strValue.Substring(iCol + 2, p_strValue.Length - (iCol + 2)).Replace("'", "''"))
			strSQL.Append("'")

			p_oCmd.CommandText = strSQL.ToString()

			strSQL = Nothing

			recMand = p_oCmd.Execute()
			If (recMand.EOF = False) Then
				strMandId = recMand.Fields("IDMANDAT").Value.ToString()
			Else
				'Valeur par defaut
				strMandId = "0"
			End If
		Else
			' IL N'Y A PAS L'IDENTIFIANT DU MANDAT DANS LA REF MANDAT
			' ON NE TRAITE PAS LE MODE DE DEBIT D'UN VIREMENT SEPA
			' LE MODE DE DEBIT D'UN VIREMENT SEPA N'EST PAS MIS A JOUR
		End If

		' Releases the recordset in both branches, including the one created by New when no query
		' ran.
		FreeDbContext(recMand, Nothing, Nothing, 0)

		m_GetMandateId = strMandId

	End Function

	'DEBUT 384807 - Validation des rejets.
	Private Function m_TestCatSerie(ByVal p_iVirType As Short, ByVal p_strLevel As String, ByRef p_oCmd As Command, ByRef p_strValue As String) As Boolean

		' The cache key joins the transfer type, entity name and label with no separator: type 3,
		' entity "E" and label "L" give "3EL". RM lookups use one table and all other levels use
		' another.
		Dim strSQL As New StringBuilder("", 128)
		Dim recCat As Recordset = Nothing

		strSQL.Append(p_iVirType)
		strSQL.Append(Entity_Name)
		strSQL.Append(p_strValue)

		'Avant d'aller chercher dans la base, on cherche dans le HashTable
		If String.Compare(p_strLevel, "RM") = 0 Then
			' On a cache hit, p_strValue (passed ByRef) is replaced by the cached IDCAT and no
			' query runs.
			If m_HashRmCat.ContainsKey(strSQL.ToString()) Then
				p_strValue = m_HashRmCat.Item(strSQL.ToString()).ToString()
				strSQL = Nothing
				Return True
			End If
		Else
			If m_HashTrnCat.ContainsKey(strSQL.ToString()) Then
				p_strValue = m_HashTrnCat.Item(strSQL.ToString()).ToString()
				strSQL = Nothing
				Return True
			End If
		End If

		Dim SQL As New System.Text.StringBuilder("", 512)
		Dim bFounded As Boolean = False
		Dim Impl_ORDERPAY As ImplORDERPAY = Nothing

		' At RM level, the query matches a category of this entity and transfer type with this
		' label. The user must belong to the entity through UTILS, and the category must not be
		' listed for the user in AUTOACCTRANS.
		If String.Compare(p_strLevel, "RM") = 0 Then
			SQL.Append("select CAT_TRANS_PAY.IDCAT from CAT_TRANS_PAY where VPNAME =  '")
			SQL.Append(Entity_Name.Replace("'", "''"))
			SQL.Append("' AND TYPETRANS=")
			SQL.Append(p_iVirType.ToString())
			SQL.Append(" AND VPNAME IN (SELECT VPNAME FROM UTILS WHERE VUNAME = '")
			SQL.Append(User_Name.ToString().Replace("'", "''"))
			SQL.Append("') AND CAT_TRANS_PAY.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
			SQL.Append(User_Name.ToString().Replace("'", "''"))
			SQL.Append("') AND LIBELLE = N'")
			SQL.Append((p_strValue.Replace("'", "''").ToString() & "'"))
		Else
			' For type 7, the category must be linked through AP_CAT to an active level-0 AP of
			' its own type. The entity condition comes from GetCatTransPayClauseForOp, using the
			' name ImplORDERPAY.ImplCPEntityName returns for this entity.
			If p_iVirType = 7 Then

				Impl_ORDERPAY = New ImplORDERPAY()

				SQL.Append("SELECT CAT_TRANS_PAY.IDCAT FROM AP,AP_CAT,CAT_TRANS_PAY WHERE AP.APLEVEL = 0 AND AP.STATUS = 1 AND AP.APTYPE = 0 AND AP.IDAP = AP_CAT.IDAP AND CAT_TRANS_PAY.IDCAT = AP_CAT.IDCAT AND CAT_TRANS_PAY.TYPETRANS = AP.DATATYPE AND ")
				SQL.Append(GetCatTransPayClauseForOp("7", "CAT_TRANS_PAY", CP_Type, Impl_ORDERPAY.ImplCPEntityName(Entity_Name, p_oCmd), Entity_Name))
				SQL.Append(" AND CAT_TRANS_PAY.TYPETRANS=7")
				SQL.Append(" AND CAT_TRANS_PAY.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
				SQL.Append(User_Name.ToString().Replace("'", "''"))
				SQL.Append("') AND CAT_TRANS_PAY.LIBELLE = N'")
				SQL.Append(p_strValue.Replace("'", "''").ToString())
				SQL.Append("'")

				Impl_ORDERPAY = Nothing

			Else
				' For other types, the query uses the same AP link, with AP and category both
				' belonging to this entity, plus the same user checks as at RM level.
				SQL.Append("SELECT CAT_TRANS_PAY.IDCAT FROM AP,AP_CAT,CAT_TRANS_PAY WHERE AP.APLEVEL = 0 AND AP.STATUS = 1 AND AP.APTYPE = 0 AND AP.IDAP = AP_CAT.IDAP AND CAT_TRANS_PAY.IDCAT = AP_CAT.IDCAT AND AP.VPNAME = CAT_TRANS_PAY.VPNAME AND CAT_TRANS_PAY.TYPETRANS = AP.DATATYPE AND CAT_TRANS_PAY.VPNAME =  '")
				SQL.Append(Entity_Name.Replace("'", "''"))
				SQL.Append("' AND CAT_TRANS_PAY.VPNAME IN (SELECT VPNAME FROM UTILS WHERE VUNAME = '")
				SQL.Append(User_Name.ToString().Replace("'", "''"))
				SQL.Append("') AND CAT_TRANS_PAY.TYPETRANS=")
				SQL.Append(p_iVirType.ToString())
				SQL.Append(" AND CAT_TRANS_PAY.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
				SQL.Append(User_Name.ToString().Replace("'", "''"))
				SQL.Append("') AND CAT_TRANS_PAY.LIBELLE = N'")
				SQL.Append(p_strValue.Replace("'", "''").ToString())
				SQL.Append("'")

			End If

		End If

		p_oCmd.CommandText = SQL.ToString()
		recCat = p_oCmd.Execute()

		' On a match, p_strValue becomes the IDCAT and is cached under the key built from the
		' original label. A miss leaves p_strValue unchanged, returns False and is not cached, so
		' the same label is queried again next time.
		If Not recCat.EOF Then

			p_strValue = CType(recCat.Fields("IDCAT").Value, String)
			If p_strValue Is Nothing = False Then
				bFounded = True

				If String.Compare(p_strLevel, "RM") = 0 Then
					m_HashRmCat.Add(strSQL.ToString(), p_strValue)
				Else
					m_HashTrnCat.Add(strSQL.ToString(), p_strValue)
				End If

			End If
		End If

		FreeDbContext(recCat, Nothing, Nothing, 0)
		SQL = Nothing
		strSQL = Nothing

		Return bFounded

	End Function
	'FIN 384807 - Validation des rejets.


#End Region

End Class
