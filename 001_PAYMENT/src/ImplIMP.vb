' Reads a per-entity option from the OPT_IMPORT1 table through ADODB, and turns the beneficiary
' section of an XPath-navigable XML document into a hashtable of column values for the beneficiary
' record. The caller passes the value table and a matching type table: an empty value table is
' filled by adding every key and its column type, while a non-empty one only has its values
' overwritten. After either branch, a BENEF_RIB that looks like an IBAN of one of ten listed
' countries is rewritten by the native Iban.dll routine, using an unmanaged buffer that is always
' released in Finally. Failures are reported through RaiseComException with a bracketed numeric
' code, and the shared WriteStackTrace flag lets only the first reported error carry its stack
' trace.
Option Strict Off
Option Explicit On

Imports System.Xml.XPath
Imports System.IO
Imports ADODB

Partial Public Class ImplIMP
    Inherits BASE

    ''' <summary>
    ''' Binds RtlZeroMemory from kernel32, which fills length bytes at the given address with zeros;
    ''' used here to clear the unmanaged output buffer before the native IBAN call writes into it.
    ''' </summary>
    Public Declare Sub ZeroMemory Lib "kernel32.dll" Alias "RtlZeroMemory" (ByVal handle As IntPtr, ByVal length As UInteger)

    ''' <summary>
    ''' A Declare with no Ansi/Unicode/Auto modifier marshals the String argument as ANSI. Each
    ''' output is a raw pointer with its own capacity, so the caller owns every buffer, and can pass
    ''' IntPtr.Zero with a length of 0 for outputs it does not want.
    ''' </summary>
    Private Declare Function ExtractSbeAccountFromIBAN Lib "Iban.dll" ( _
                ByVal pszIban As String, _
                ByVal pszRIB As IntPtr, _
                ByVal iRIBLen As Int32, _
                ByVal pszKey As IntPtr, _
                ByVal iKeyLen As Int32, _
                ByVal pszCountryCode As IntPtr, _
                ByVal iCountryCodeLen As Int32 _
                ) As Int32

#Region "Import constants"

    ''' <summary>
    ''' Message texts for import errors; the RM and TRN suffixes tag which level of the import
    ''' reported the problem.
    ''' </summary>
    Private Const ERROR1_RM_LEVEL As String = "Series is not parameterized. (RM IMP)"
    Private Const ERROR2_RM_LEVEL As String = "Transaction category is unknown. (RM IMP)"
    Private Const ERROR1_TRM_LEVEL As String = "Transaction category is unknown or series is not parameterized. (TRN IMP)"
    Private Const ERROR1 As String = "Xml file is not well formed."
    Private Const ERROR2 As String = "Xml file does not contain payment tag."
    Private Const ERROR3 As String = "Only transaction level is supported. (IMP)"
    Private Const ERROR4 As String = " Mandate not found."
    ''' <summary>
    ''' Used as a prefix followed by the native return code, so a return value of 3 yields the text
    ''' ending in ":3".
    ''' </summary>
    Private Const ERROR5 As String = "Error come from ExtractSbeAccountFromIBAN :"
    Private Const ERROR6 As String = "Id message not found."
#End Region

#Region "Member Variable"
    ''' <summary>
    ''' Batch origin and description; the constructor replaces Nothing with empty strings so string
    ''' operations on them do not hit a null.
    ''' </summary>
    Private m_strBatchAppOri As String = Nothing
    Private m_strBatchDesc As String = Nothing
    ''' <summary>
    ''' Import control switches; the six values from SetCtrlDateExec through SetDeductBic below can
    ''' only be written from outside the class, never read back.
    ''' </summary>
    Private m_IsCheckRmLevel As Boolean = False
    Private m_blnStrictCtrl As Boolean = False
    Private m_blnCtrlDateExec As Boolean = False
    Private m_iBicCtrl As Short = 0
    Private m_iCtrlIdBankCpteBenef As Short = 0
    Private m_iCtrlCombiBicIban As Short = 0
    Private m_iDeductBic As Short = 0
    Private m_iIBANStrict As Short = 0
    Private m_iImpBenefReplaceMode As Short = 0

    ''' <summary>
    ''' Lookup tables keyed by category; each is created empty in the constructor, so the code can
    ''' use them without a null check.
    ''' </summary>
    Private m_HashTrnCat As Hashtable = Nothing
    Private m_HashRmCat As Hashtable = Nothing

    ''' <summary>
    ''' Both start at 2 in the constructor rather than at 0 or 1.
    ''' </summary>
    Private m_IsAskedBenefModeStrict As Integer
    Private m_IsAskedBenefModeGest As Integer

    ''' <summary>
    ''' Per-key control tables, created empty in the constructor with an initial capacity of 10 that
    ''' grows as needed.
    ''' </summary>
    Private m_HashIsCtrlCat As Hashtable = Nothing
    Private m_HashIsCtrlBk As Hashtable = Nothing
    Private m_HashIsCtrlProf As Hashtable = Nothing
    Private m_HashIsCtrlDon As Hashtable = Nothing
    Private m_HashIsCtrlPayeRes As Hashtable = Nothing
    Private m_HashIsCtrlPaye As Hashtable = Nothing
    Private m_HashIsCtrlAg As Hashtable = Nothing
    Private m_HashIsCtrlCreaMajBenef As Hashtable = Nothing

    ''' <summary>
    ''' Beneficiary creation and update options; three of them are set through the write-only
    ''' properties below.
    ''' </summary>
    Private m_iCanUpdateBenefFromMdtheque As Short = 0
    Private m_iCanCreateBenefFromMdtheque As Short = 0
    Private m_iCreateBenefValidFromMdtheque As Short = 0
    Private m_iCanUpdateBenefFromRCD As Short = 0

    ''' <summary>
    ''' Holds the moment the instance was built: the constructor overwrites the default Date with
    ''' Date.Now, so every use within one import sees the same timestamp.
    ''' </summary>
    Private m_objDateTime As System.DateTime = Nothing

#End Region

    ''' <summary>
    ''' Gives every string and hashtable field a non-null value and fixes the timestamp, so methods
    ''' can rely on these fields without null checks.
    ''' </summary>
    Public Sub New()
        m_strBatchAppOri = ""
        m_strBatchDesc = ""

        ' A capacity of 10 is only a starting size; a Hashtable grows when more keys are added.
        m_HashTrnCat = New Hashtable(10)
        m_HashRmCat = New Hashtable(10)

        m_HashIsCtrlCat = New Hashtable(10)
        m_HashIsCtrlBk = New Hashtable(10)

        m_HashIsCtrlProf = New Hashtable(10)
        m_HashIsCtrlDon = New Hashtable(10)
        m_HashIsCtrlPayeRes = New Hashtable(10)
        m_HashIsCtrlPaye = New Hashtable(10)
        m_HashIsCtrlAg = New Hashtable(10)
        m_HashIsCtrlCreaMajBenef = New Hashtable(10)

        ' Both modes start at 2, a value outside 0 and 1.
        m_IsAskedBenefModeStrict = 2
        m_IsAskedBenefModeGest = 2

        ' The first assignment is replaced immediately, so the stored value is the construction
        ' time.
        m_objDateTime = New Date
        m_objDateTime = Date.Now
    End Sub

#Region "Property implementation"

    ''' <summary>
    ''' Each property below only copies its value into the matching field; nothing is checked here,
    ''' so any Short or Boolean is accepted as it comes.
    ''' </summary>
    WriteOnly Property SetUpdateBenefFromMdtheque() As Short
        Set(ByVal Value As Short)
            m_iCanUpdateBenefFromMdtheque = Value
        End Set
    End Property

    WriteOnly Property SetCreateBenefValidFromMdtheque() As Short
        Set(ByVal Value As Short)
            m_iCreateBenefValidFromMdtheque = Value
        End Set
    End Property

    WriteOnly Property SetCreateBenefFromMdtheque() As Short
        Set(ByVal Value As Short)
            m_iCanCreateBenefFromMdtheque = Value
        End Set
    End Property

    WriteOnly Property SetCtrlDateExec() As Boolean
        Set(ByVal Value As Boolean)
            m_blnCtrlDateExec = Value
        End Set
    End Property

    WriteOnly Property SetStrictCtrl() As Boolean
        Set(ByVal Value As Boolean)
            m_blnStrictCtrl = Value
        End Set
    End Property

    WriteOnly Property SetDeductBic() As Short
        Set(ByVal Value As Short)
            m_iDeductBic = Value
        End Set
    End Property

#End Region

#Region "Get Mode_REM_IMP(ALL - NONE)"
    ' Return ALL or NONE from database
    Private Function m_GetModeRej(ByRef p_oCmd As Command) As Integer
        ' The recordset is declared outside Try so both the normal path and the Catch can pass it
        ' to FreeDbContext.
        Dim l_oRs As Recordset = Nothing
        Dim l_strSQL As New System.Text.StringBuilder("", 256)

        Try
            ' Looks up the single MODREJBENEF option row for the current entity name.
            l_strSQL.Append("Select MODREJBENEF from OPT_IMPORT1 where VPNAME = '")
            ' Every single quote in Entity_Name is doubled, so a name such as O'Neil becomes
            ' O''Neil and stays inside the SQL string literal.
            l_strSQL.Append(Replace(Entity_Name, "'", "''"))
            l_strSQL.Append("'")

            p_oCmd.CommandText = l_strSQL.ToString()

            ' The SQL is passed to Execute as well as set on CommandText; the recordset returned
            ' by Execute is the one read below.
            l_oRs = p_oCmd.Execute(l_strSQL.ToString())

            Dim l_iModeRej As Integer = 0
            ' An entity with no OPT_IMPORT1 row gives EOF at once and the method returns 0;
            ' otherwise the first row's value is converted to Integer.
            If Not l_oRs.EOF Then
                l_iModeRej = CType(l_oRs.Fields("MODREJBENEF").Value, Integer)
            End If
            ' The recordset is freed before returning on the normal path as well as in the Catch.
            FreeDbContext(l_oRs, Nothing, Nothing, 0)
            Return l_iModeRej
        Catch l_objException As Exception
            l_strSQL = Nothing
            FreeDbContext(l_oRs, Nothing, Nothing, 0)
            ' Only the first error reported through this flag carries the stack trace, inside an
            ' HTML comment marker; after the flag is set, later errors send the message alone.
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[14002]" + l_objException.Message + "<!--" + l_objException.StackTrace + "-->")
            Else
                RaiseComException("[14002]" + l_objException.Message)
            End If
            ' Reached only if RaiseComException returns without throwing; callers then see 0, the
            ' same value as a missing option row.
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Works in one of two modes chosen by p_oHashBenefValue.Count. The value table and the type
    ''' table must start out in step: Hashtable.Add throws on a key that already exists, so in the
    ''' fill mode neither table may already hold any of these keys, or the ArgumentException is
    ''' reported as a [14003] error.
    ''' </summary>
    Private Sub m_GetBenefValue(ByRef p_oHashBenefValue As Hashtable, _
                                ByRef p_objXmlDoc As XPathNavigator, _
                                ByRef l_oHashBenefType As Hashtable)
        ' Starts as IntPtr.Zero so the Finally block can tell whether an unmanaged buffer was ever
        ' allocated.
        Dim pszRib As IntPtr = IntPtr.Zero
        Dim ibanStr As String = ""
        Try
            ' A non-empty table is taken to already hold these keys, so values are assigned
            ' through Item, and no type entries are added because the type table is expected to
            ' have them already.
            If p_oHashBenefValue.Count > 0 Then
                ' Hashtable keys are compared case-sensitively by default, so each key here must
                ' match the spelling used in the fill branch exactly.
                p_oHashBenefValue.Item("SOURCE") = "1"
                SetTagValue(p_oHashBenefValue, "BENEF_NAME", "//beneficiary_list/beneficiary/identification/identification_code", p_objXmlDoc, True)

                ' Attribute w of identification_code, read with the same XPath in both branches.
                SetTagValue(p_oHashBenefValue, "LOCAL_OR_CENTRAL", "//beneficiary_list/beneficiary/identification/identification_code/@w", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_LABEL", "//beneficiary_list/beneficiary/identification/beneficiary_name", p_objXmlDoc, True)

                ' Values that do not come from the XML are taken from the entity and user context
                ' of the base class.
                p_oHashBenefValue.Item("VPNAME") = Entity_Name

                SetTagValue(p_oHashBenefValue, "TYPE", "//beneficiary_list/beneficiary/type", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "ID_NATIONAL", "//beneficiary_list/beneficiary/identification/local_identifier", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_ID_OTHER_TYPE", "//beneficiary_list/beneficiary/identification/other_identifier_type", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_ID_OTHER", "//beneficiary_list/beneficiary/identification/other_identifier", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_ADDRESS", "//beneficiary_list/beneficiary/identification/address", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_POST_CODE", "//beneficiary_list/beneficiary/identification/postal_code", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_CODE_PROV", "//beneficiary_list/beneficiary/identification/province", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_TOWN", "//beneficiary_list/beneficiary/identification/town", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_STATE", "//beneficiary_list/beneficiary/identification/state", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_COUNTRY", "//beneficiary_list/beneficiary/identification/country_code", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_NON_RESIDENT", "//beneficiary_list/beneficiary/identification/non_resident_flag", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_INTERLOCUTEUR", "//beneficiary_list/beneficiary/identification/contact", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_SERVICE", "//beneficiary_list/beneficiary/identification/department", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_TELEPHONE", "//beneficiary_list/beneficiary/identification/telephone_number", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_FAX", "//beneficiary_list/beneficiary/identification/fax_number", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_EMAIL", "//beneficiary_list/beneficiary/identification/email", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "PROPRIO_COMPTE", "//beneficiary_list/beneficiary/identification/accountowner", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "NOM_PROPRIO", "//beneficiary_list/beneficiary/identification/accountowner_name", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "ADDR_PROPRIO", "//beneficiary_list/beneficiary/identification/accountowner_address", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "CP_PROPRIO", "//beneficiary_list/beneficiary/identification/accountowner_postalcode", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "VILLE_PROPRIO", "//beneficiary_list/beneficiary/identification/accountowner_town", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "AUTH_NUMBER", "//beneficiary_list/beneficiary/identification/authorisation_number", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_BANK_NAME", "//beneficiary_list/beneficiary/beneficiary_bank/bank_name", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BANK_ID_OTHER_TYPE", "//beneficiary_list/beneficiary/beneficiary_bank/other_identifier_type", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BANK_ID_OTHER", "//beneficiary_list/beneficiary/beneficiary_bank/other_identifier", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_BIC_CODE", "//beneficiary_list/beneficiary/beneficiary_bank/BIC_code", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_BIC_CODE1", "//beneficiary_list/beneficiary/beneficiary_bank/Code_BIC1", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "POSTAL_ACCOUNT", "//beneficiary_list/beneficiary/beneficiary_bank/postal_account", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_BANK_POST_CO", "//beneficiary_list/beneficiary/beneficiary_bank/postal_code", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BANK_CODE_PROV", "//beneficiary_list/beneficiary/beneficiary_bank/province", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_BANK_TOWN", "//beneficiary_list/beneficiary/beneficiary_bank/town", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BANK_STATE", "//beneficiary_list/beneficiary/beneficiary_bank/state", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_BANK_COUNTRY", "//beneficiary_list/beneficiary/beneficiary_bank/country_code", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_BANK_ADDRESS", "//beneficiary_list/beneficiary/beneficiary_bank/address", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_RIB_TYPE", "//beneficiary_list/beneficiary/beneficiary_account/identifier_type", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "IBAN_KEY", "//beneficiary_list/beneficiary/beneficiary_account/IBAN_key", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_RIB", "//beneficiary_list/beneficiary/beneficiary_account/local_account_identifier", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "DEVISE_ACCT", "//beneficiary_list/beneficiary/beneficiary_account/currency_code", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "DOM_ACCT", "//beneficiary_list/beneficiary/beneficiary_account/domiciliation", p_objXmlDoc, True)

                ' Reset to an empty string on each update; its type entry, added in the fill
                ' branch, is INTEGER.
                p_oHashBenefValue.Item("VALIDTIERS") = ""

                ' The current user's short and full names are written on every pass, replacing
                ' whatever the table held.
                p_oHashBenefValue.Item("STATUS_VUNAME") = User_Name
                p_oHashBenefValue.Item("STATUS_FULLVUNAME") = FullUser_Name
                p_oHashBenefValue.Item("STATUS_ACTION") = ""

                SetTagValue(p_oHashBenefValue, "BENEFICIARY_GROUP", "//beneficiary_list/beneficiary/beneficiary_group", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "AVAILABLE_FOR", "//beneficiary_list/beneficiary/available_for", p_objXmlDoc, True)
            Else 'Benef Not Found In Hash => Insert
                ' Each Add is paired with an Add of the same key to the type table, giving the
                ' column type (STRING or INTEGER) for that value.
                p_oHashBenefValue.Add("SOURCE", "1")
                ' SOURCE is set to "1" in both branches and typed INTEGER.
                l_oHashBenefType.Add("SOURCE", "INTEGER")

                SetTagValue(p_oHashBenefValue, "BENEF_NAME", "//beneficiary_list/beneficiary/identification/identification_code", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_NAME", "STRING")

                ' The flag passed to SetTagValue is True here, as in the update branch, although
                ' the other calls in this branch pass False; this key also gets no type entry.
                SetTagValue(p_oHashBenefValue, "LOCAL_OR_CENTRAL", "//beneficiary_list/beneficiary/identification/identification_code/@w", p_objXmlDoc, True)

                SetTagValue(p_oHashBenefValue, "BENEF_LABEL", "//beneficiary_list/beneficiary/identification/beneficiary_name", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_LABEL", "STRING")

                p_oHashBenefValue.Add("VPNAME", Entity_Name)
                l_oHashBenefType.Add("VPNAME", "STRING")

                SetTagValue(p_oHashBenefValue, "TYPE", "//beneficiary_list/beneficiary/type", p_objXmlDoc, False)
                l_oHashBenefType.Add("TYPE", "INTEGER")

                SetTagValue(p_oHashBenefValue, "ID_NATIONAL", "//beneficiary_list/beneficiary/identification/local_identifier", p_objXmlDoc, False)
                l_oHashBenefType.Add("ID_NATIONAL", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_ID_OTHER_TYPE", "//beneficiary_list/beneficiary/identification/other_identifier_type", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_ID_OTHER_TYPE", "INTEGER")

                SetTagValue(p_oHashBenefValue, "BENEF_ID_OTHER", "//beneficiary_list/beneficiary/identification/other_identifier", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_ID_OTHER", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_ADDRESS", "//beneficiary_list/beneficiary/identification/address", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_ADDRESS", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_POST_CODE", "//beneficiary_list/beneficiary/identification/postal_code", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_POST_CODE", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_CODE_PROV", "//beneficiary_list/beneficiary/identification/province", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_CODE_PROV", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_TOWN", "//beneficiary_list/beneficiary/identification/town", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_TOWN", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_STATE", "//beneficiary_list/beneficiary/identification/state", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_STATE", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_COUNTRY", "//beneficiary_list/beneficiary/identification/country_code", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_COUNTRY", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_NON_RESIDENT", "//beneficiary_list/beneficiary/identification/non_resident_flag", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_NON_RESIDENT", "INTEGER")

                SetTagValue(p_oHashBenefValue, "BENEF_INTERLOCUTEUR", "//beneficiary_list/beneficiary/identification/contact", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_INTERLOCUTEUR", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_SERVICE", "//beneficiary_list/beneficiary/identification/department", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_SERVICE", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_TELEPHONE", "//beneficiary_list/beneficiary/identification/telephone_number", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_TELEPHONE", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_FAX", "//beneficiary_list/beneficiary/identification/fax_number", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_FAX", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_EMAIL", "//beneficiary_list/beneficiary/identification/email", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_EMAIL", "STRING")

                SetTagValue(p_oHashBenefValue, "PROPRIO_COMPTE", "//beneficiary_list/beneficiary/identification/accountowner", p_objXmlDoc, False)
                l_oHashBenefType.Add("PROPRIO_COMPTE", "INTEGER")

                SetTagValue(p_oHashBenefValue, "NOM_PROPRIO", "//beneficiary_list/beneficiary/identification/accountowner_name", p_objXmlDoc, False)
                l_oHashBenefType.Add("NOM_PROPRIO", "STRING")

                SetTagValue(p_oHashBenefValue, "ADDR_PROPRIO", "//beneficiary_list/beneficiary/identification/accountowner_address", p_objXmlDoc, False)
                l_oHashBenefType.Add("ADDR_PROPRIO", "STRING")

                SetTagValue(p_oHashBenefValue, "CP_PROPRIO", "//beneficiary_list/beneficiary/identification/accountowner_postalcode", p_objXmlDoc, False)
                l_oHashBenefType.Add("CP_PROPRIO", "STRING")

                SetTagValue(p_oHashBenefValue, "VILLE_PROPRIO", "//beneficiary_list/beneficiary/identification/accountowner_town", p_objXmlDoc, False)
                l_oHashBenefType.Add("VILLE_PROPRIO", "STRING")

                SetTagValue(p_oHashBenefValue, "AUTH_NUMBER", "//beneficiary_list/beneficiary/identification/authorisation_number", p_objXmlDoc, False)
                l_oHashBenefType.Add("AUTH_NUMBER", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_BANK_NAME", "//beneficiary_list/beneficiary/beneficiary_bank/bank_name", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_BANK_NAME", "STRING")

                SetTagValue(p_oHashBenefValue, "BANK_ID_OTHER_TYPE", "//beneficiary_list/beneficiary/beneficiary_bank/other_identifier_type", p_objXmlDoc, False)
                l_oHashBenefType.Add("BANK_ID_OTHER_TYPE", "INTEGER")

                SetTagValue(p_oHashBenefValue, "BANK_ID_OTHER", "//beneficiary_list/beneficiary/beneficiary_bank/other_identifier", p_objXmlDoc, False)
                l_oHashBenefType.Add("BANK_ID_OTHER", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_BIC_CODE", "//beneficiary_list/beneficiary/beneficiary_bank/BIC_code", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_BIC_CODE", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_BIC_CODE1", "//beneficiary_list/beneficiary/beneficiary_bank/Code_BIC1", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_BIC_CODE1", "STRING")

                SetTagValue(p_oHashBenefValue, "POSTAL_ACCOUNT", "//beneficiary_list/beneficiary/beneficiary_bank/postal_account", p_objXmlDoc, False)
                l_oHashBenefType.Add("POSTAL_ACCOUNT", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_BANK_POST_CO", "//beneficiary_list/beneficiary/beneficiary_bank/postal_code", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_BANK_POST_CO", "STRING")

                SetTagValue(p_oHashBenefValue, "BANK_CODE_PROV", "//beneficiary_list/beneficiary/beneficiary_bank/province", p_objXmlDoc, False)
                l_oHashBenefType.Add("BANK_CODE_PROV", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_BANK_TOWN", "//beneficiary_list/beneficiary/beneficiary_bank/town", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_BANK_TOWN", "STRING")

                SetTagValue(p_oHashBenefValue, "BANK_STATE", "//beneficiary_list/beneficiary/beneficiary_bank/state", p_objXmlDoc, False)
                l_oHashBenefType.Add("BANK_STATE", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_BANK_COUNTRY", "//beneficiary_list/beneficiary/beneficiary_bank/country_code", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_BANK_COUNTRY", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_BANK_ADDRESS", "//beneficiary_list/beneficiary/beneficiary_bank/address", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_BANK_ADDRESS", "STRING")

                SetTagValue(p_oHashBenefValue, "BENEF_RIB_TYPE", "//beneficiary_list/beneficiary/beneficiary_account/identifier_type", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_RIB_TYPE", "INTEGER")

                ' IBAN_KEY gets no entry in the type table, unlike the keys around it.
                SetTagValue(p_oHashBenefValue, "IBAN_KEY", "//beneficiary_list/beneficiary/beneficiary_account/IBAN_key", p_objXmlDoc, False)

                SetTagValue(p_oHashBenefValue, "BENEF_RIB", "//beneficiary_list/beneficiary/beneficiary_account/local_account_identifier", p_objXmlDoc, False)
                l_oHashBenefType.Add("BENEF_RIB", "STRING")

                SetTagValue(p_oHashBenefValue, "DEVISE_ACCT", "//beneficiary_list/beneficiary/beneficiary_account/currency_code", p_objXmlDoc, False)
                l_oHashBenefType.Add("DEVISE_ACCT", "STRING")

                SetTagValue(p_oHashBenefValue, "DOM_ACCT", "//beneficiary_list/beneficiary/beneficiary_account/domiciliation", p_objXmlDoc, False)
                l_oHashBenefType.Add("DOM_ACCT", "STRING")

                p_oHashBenefValue.Add("VALIDTIERS", "")
                l_oHashBenefType.Add("VALIDTIERS", "INTEGER")

                p_oHashBenefValue.Add("STATUS_VUNAME", User_Name)
                l_oHashBenefType.Add("STATUS_VUNAME", "STRING")
                p_oHashBenefValue.Add("STATUS_FULLVUNAME", FullUser_Name)
                l_oHashBenefType.Add("STATUS_FULLVUNAME", "STRING")
                p_oHashBenefValue.Add("STATUS_ACTION", "")
                l_oHashBenefType.Add("STATUS_ACTION", "INTEGER")

                ' BENEFICIARY_GROUP and AVAILABLE_FOR also get no type entry.
                SetTagValue(p_oHashBenefValue, "BENEFICIARY_GROUP", "//beneficiary_list/beneficiary/beneficiary_group", p_objXmlDoc, False)

                SetTagValue(p_oHashBenefValue, "AVAILABLE_FOR", "//beneficiary_list/beneficiary/available_for", p_objXmlDoc, False)

                ' METTRE A JOUR L'IBAN 
            End If
            ' Runs after both branches, so the IBAN step sees the value just read from the XML. If
            ' BENEF_RIB is absent, the lookup yields Nothing and ToString throws, which is
            ' reported as a [14003] error.
            ibanStr = p_oHashBenefValue("BENEF_RIB").ToString
            ' Accepts only a value whose two-letter prefix and total length match one of the
            ' listed countries' IBAN lengths. For example, a value of 27 characters starting with
            ' FR is converted, a 26-character FR value is left as it is, and a lowercase fr prefix
            ' does not match because the comparison is case-sensitive. Each length is tested
            ' before Substring, so a value shorter than 2 characters fails the length test and
            ' Substring is never called on it.
            If (ibanStr.Length = 16 AndAlso String.Compare(ibanStr.Substring(0, 2), "BE") = 0) OrElse
               (ibanStr.Length = 21 AndAlso String.Compare(ibanStr.Substring(0, 2), "CH") = 0) OrElse
               (ibanStr.Length = 24 AndAlso String.Compare(ibanStr.Substring(0, 2), "CZ") = 0) OrElse
               (ibanStr.Length = 22 AndAlso String.Compare(ibanStr.Substring(0, 2), "DE") = 0) OrElse
               (ibanStr.Length = 24 AndAlso String.Compare(ibanStr.Substring(0, 2), "ES") = 0) OrElse
               (ibanStr.Length = 27 AndAlso String.Compare(ibanStr.Substring(0, 2), "FR") = 0) OrElse
               (ibanStr.Length = 22 AndAlso String.Compare(ibanStr.Substring(0, 2), "GB") = 0) OrElse
               (ibanStr.Length = 22 AndAlso String.Compare(ibanStr.Substring(0, 2), "IE") = 0) OrElse
               (ibanStr.Length = 27 AndAlso String.Compare(ibanStr.Substring(0, 2), "IT") = 0) OrElse
               (ibanStr.Length = 18 AndAlso String.Compare(ibanStr.Substring(0, 2), "NL") = 0) Then

                ' Allocates one byte per IBAN character for the native output; the Finally block
                ' releases this memory on every path.
                pszRib = System.Runtime.InteropServices.Marshal.AllocHGlobal(ibanStr.Length)
                ' Zeroes the whole buffer first, so any bytes the native call leaves untouched
                ' read as string terminators. Option Strict Off allows the Integer length to be
                ' passed to the UInteger parameter.
                ZeroMemory(pszRib, ibanStr.Length)

                ' The capacity passed is one less than the buffer size, so as long as the routine
                ' stays within it, the last byte stays zero and ends the ANSI string read below.
                ' The key and country-code outputs are not requested.
                Dim iRet As Int32 = ExtractSbeAccountFromIBAN(ibanStr, pszRib, ibanStr.Length - 1, IntPtr.Zero, 0, IntPtr.Zero, 0)
                ' A return value of 0 means success: the buffer is read as a null-terminated ANSI
                ' string and replaces the IBAN in BENEF_RIB.
                If iRet = 0 Then
                    p_oHashBenefValue("BENEF_RIB") = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pszRib)
                Else
                    ' Any nonzero code is reported with ERROR5; if RaiseComException throws, the
                    ' Catch below reports it again with the [14003] prefix.
                    RaiseComException(ERROR5 & iRet)
                End If

            End If
        Catch l_objException As System.Exception

            ' Uses the same first-error-only stack trace rule as m_GetModeRej, sharing the
            ' WriteStackTrace flag with it.
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[14003]" + l_objException.Message + "<!--" + l_objException.StackTrace + "-->")
            Else
                RaiseComException("[14003]" + l_objException.Message)
            End If

        Finally
            ' Runs on success and after an error alike; the pointer is non-zero only when the IBAN
            ' branch allocated the buffer, so memory is freed exactly once and never freed when
            ' nothing was allocated.
            If (Not pszRib = IntPtr.Zero) Then
                System.Runtime.InteropServices.Marshal.FreeHGlobal(pszRib)
            End If
            ibanStr = Nothing
        End Try

    End Sub

#End Region

End Class
