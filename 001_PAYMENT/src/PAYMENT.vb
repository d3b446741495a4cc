' Serves as the root COM object of the payment component. A caller first sets connection and user
' settings on its properties, then asks an accessor for one of the functional objects. Each
' accessor creates its object only on the first call, assigns it a chosen subset of the current
' settings, keeps it in a private field and returns that same instance every time after. Because
' settings are passed only once, they must be assigned before the first accessor call, and later
' changes are not seen by objects already built. AP and RP inherit this class, so they carry the
' same settings and accessors.
Option Explicit On
Option Strict On
Imports COMMONPAY
Imports System.Runtime.InteropServices
<ClassInterfaceAttribute(ClassInterfaceType.None), _
Guid("FD90AE75-6B19-4200-A543-6A3D694A0BE5"), _
ProgId("PAYMENT.PAYMENT")> _
Public Class PAYMENT
    Implements _PAYMENT
    ''' <summary>
    ''' There is one cache field per accessor, and Nothing means that object has not been requested
    ''' yet. No code here resets these fields, so each object lives as long as this instance.
    ''' </summary>
    Private m_objImp As IMP = Nothing
    Private m_objAp As AP = Nothing
    Private m_objBatch As BATCH = Nothing
    Private m_objConstitute As CONSTITUTE = Nothing
    Private m_objChange As CHANGE = Nothing
    Private m_objRp As RP = Nothing
    Private m_objExp As EXP = Nothing
    Private m_objTools As TOOLS = Nothing
    Private m_objProcedure As PROCEDURE = Nothing
    Private m_objOrderpay As ORDERPAY = Nothing
    Private m_objCutofftime As CutOffTime = Nothing
    Private m_objHst As HISTORY = Nothing
    Private m_objBenef As BENEFICIARY = Nothing
    Private m_objMandat As MANDATS = Nothing
    Private m_objRecurrence As RECURRENCE = Nothing
    Private m_objRules As RULES = Nothing
    Private m_objRtrn As RTRANSACTIONS = Nothing
    Private m_objParameters As PARAM = Nothing
    Private m_objPayRpt As PAYRPT = Nothing
    ''' <summary>
    ''' These are the settings handed to child objects. Strings start as Nothing, numbers at 0 and
    ''' the two privilege flags at False. A child receives those defaults when a caller never sets a
    ''' value.
    ''' </summary>
    Private m_strEntityName As String = Nothing
    Private m_strUserName As String = Nothing
    Private m_strFunctionName As String = Nothing
    Private m_strDsnFi As String = Nothing
    Private m_iDsnFiType As Short
    Private m_iCPType As Short
    Private m_strFullUserName As String = Nothing
    Private m_strFullEntityName As String = Nothing
    Private m_strServiceName As String = Nothing
    ''' <summary>
    ''' AdministratingPrivilege reaches only CHANGE and PROCEDURE, and ValidatingPrivilege reaches
    ''' only MANDATS.
    ''' </summary>
    Private m_blnAdministratingPrivilege As Boolean
    Private m_blnValidatingPrivilege As Boolean
    Private m_strInstallPath As String = Nothing
    Private m_strDsn As String = Nothing
    Private m_strCPName As String = Nothing
    Private m_iDbTO As Integer
    Private m_strDbSessionInstructions As String = Nothing
    Private m_iEntityType As Short

    ''' <summary>
    ''' Every accessor returns Object, so COM clients bind late, and .NET callers must cast the
    ''' result. EXPORTATION gets the widest set of settings. FunctionName goes only here and to
    ''' ORDERPAY. EntityType goes only here and to PARAMETERS.
    ''' </summary>
    Public Function EXPORTATION() As Object Implements _PAYMENT.EXPORTATION
        If m_objExp Is Nothing Then
            m_objExp = New EXP()
            m_objExp.EntityName = Me.EntityName
            m_objExp.UserName = Me.UserName
            m_objExp.FunctionName = Me.FunctionName
            m_objExp.ServiceName = Me.ServiceName
            m_objExp.Dsn = Me.Dsn
            m_objExp.DsnFi = Me.DsnFi
            m_objExp.DsnFiType = Me.DsnFiType
            m_objExp.FullUserName = Me.FullUserName
            m_objExp.DbTO = Me.DbTO
            m_objExp.CPType = Me.CPType
            m_objExp.CPName = Me.CPName
            m_objExp.DbSessionInstructions = Me.DbSessionInstructions
            m_objExp.EntityType = Me.EntityType
        End If
        Return m_objExp
    End Function

    ''' <summary>
    ''' CHANGE gets AdministratingPrivilege, so that flag must be set before the first call. If it
    ''' is changed later, the cached object keeps the old value.
    ''' </summary>
    Public Function CHANGE() As Object Implements _PAYMENT.CHANGE
        If m_objChange Is Nothing Then
            m_objChange = New CHANGE()
            m_objChange.EntityName = Me.EntityName
            m_objChange.UserName = Me.UserName
            m_objChange.FullUserName = Me.FullUserName
            m_objChange.ServiceName = Me.ServiceName
            m_objChange.DsnFi = Me.DsnFi
            m_objChange.DsnFiType = Me.DsnFiType
            m_objChange.AdministratingPrivilege = Me.AdministratingPrivilege
            m_objChange.DbTO = Me.DbTO
            m_objChange.Dsn = Me.Dsn
            m_objChange.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objChange
    End Function

    ''' <summary>
    ''' The accessor name CRM differs from its type: it builds and caches a CONSTITUTE object in
    ''' m_objConstitute.
    ''' </summary>
    Public Function CRM() As Object Implements _PAYMENT.CRM
        If m_objConstitute Is Nothing Then
            m_objConstitute = New CONSTITUTE()
            m_objConstitute.EntityName = Me.EntityName
            m_objConstitute.UserName = Me.UserName
            m_objConstitute.FullUserName = Me.FullUserName
            m_objConstitute.ServiceName = Me.ServiceName
            m_objConstitute.DsnFi = Me.DsnFi
            m_objConstitute.DsnFiType = Me.DsnFiType
            m_objConstitute.DbTO = Me.DbTO
            m_objConstitute.DbSessionInstructions = Me.DbSessionInstructions
            m_objConstitute.Dsn = Me.Dsn
        End If
        Return m_objConstitute
    End Function

    ''' <summary>
    ''' AP gets every setting that its own accessors later pass to APPURGE, APTASK, APSERIES and
    ''' APRUN. Those sub-objects therefore see the values this instance held when AP was first
    ''' requested.
    ''' </summary>
    Public Function AP() As Object Implements _PAYMENT.AP
        If m_objAp Is Nothing Then
            m_objAp = New AP()
            m_objAp.EntityName = Me.EntityName
            m_objAp.UserName = Me.UserName
            m_objAp.DsnFi = Me.DsnFi
            m_objAp.DsnFiType = Me.DsnFiType
            m_objAp.FullUserName = Me.FullUserName
            m_objAp.DbTO = Me.DbTO
            m_objAp.CPType = Me.CPType
            m_objAp.CPName = Me.CPName
            m_objAp.Dsn = Me.Dsn
            m_objAp.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objAp
    End Function

    ''' <summary>
    ''' RP receives exactly the settings its RPObjectif and RPSchema children use. Because RP
    ''' inherits this class, its other settings, such as CPType, CPName and Dsn, stay at their
    ''' defaults.
    ''' </summary>
    Public Function RP() As Object Implements _PAYMENT.RP
        If m_objRp Is Nothing Then
            m_objRp = New RP()
            m_objRp.EntityName = Me.EntityName
            m_objRp.UserName = Me.UserName
            m_objRp.FullUserName = Me.FullUserName
            m_objRp.DsnFi = Me.DsnFi
            m_objRp.DsnFiType = Me.DsnFiType
            m_objRp.DbTO = Me.DbTO
            m_objRp.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objRp
    End Function

    ''' <summary>
    ''' IMPORTATION is the only accessor that reads InstallPath, so InstallPath must be set before
    ''' the first call or the configuration path is built without it.
    ''' </summary>
    Public Function IMPORTATION() As Object Implements _PAYMENT.IMPORTATION
        If m_objImp Is Nothing Then
            m_objImp = New IMP()
            m_objImp.EntityName = Me.EntityName
            m_objImp.UserName = Me.UserName
            m_objImp.FullUserName = Me.FullUserName
            m_objImp.ServiceName = Me.ServiceName
            m_objImp.DsnFi = Me.DsnFi
            m_objImp.DsnFiType = Me.DsnFiType
            m_objImp.Dsn = Me.Dsn
            ' The path is built by plain concatenation. InstallPath "C:\Pay" gives
            ' "C:\Pay\impfield.xml", and a trailing backslash in InstallPath gives a doubled one.
            ' If InstallPath is Nothing, & treats it as empty and the result is "\impfield.xml".
            m_objImp.ImpConfigFile = Me.InstallPath & "\impfield.xml"
            m_objImp.DbTO = Me.DbTO
            m_objImp.CPType = Me.CPType
            m_objImp.CPName = Me.CPName
            m_objImp.DbSessionInstructions = Me.DbSessionInstructions
            m_objImp.DsnFiType = Me.DsnFiType
        End If
        Return m_objImp
    End Function

    ''' <summary>
    ''' BATCH gets no user names at all, only the data source settings, the timeout, the entity name
    ''' and the session instructions.
    ''' </summary>
    Public Function BATCH() As Object Implements _PAYMENT.BATCH
        If m_objBatch Is Nothing Then
            m_objBatch = New BATCH()
            m_objBatch.DsnFi = Me.DsnFi
            m_objBatch.DsnFiType = Me.DsnFiType
            m_objBatch.DbTO = Me.DbTO
            m_objBatch.EntityName = Me.EntityName
            m_objBatch.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objBatch
    End Function

    ''' <summary>
    ''' TOOLS is the only accessor that passes no settings. Its methods instead take data source
    ''' names and other inputs as arguments on each call.
    ''' </summary>
    Public Function TOOLS() As Object Implements _PAYMENT.TOOLS
        If m_objTools Is Nothing Then
            m_objTools = New TOOLS()
        End If
        Return m_objTools
    End Function

    ''' <summary>
    ''' Like CHANGE, PROCEDURE gets AdministratingPrivilege as it stands at the first call.
    ''' </summary>
    Public Function PROCEDURE() As Object Implements _PAYMENT.PROCEDURE
        If m_objProcedure Is Nothing Then
            m_objProcedure = New PROCEDURE()
            m_objProcedure.EntityName = Me.EntityName
            m_objProcedure.UserName = Me.UserName
            m_objProcedure.FullUserName = Me.FullUserName
            m_objProcedure.ServiceName = Me.ServiceName
            m_objProcedure.DsnFi = Me.DsnFi
            m_objProcedure.DsnFiType = Me.DsnFiType
            m_objProcedure.DbTO = Me.DbTO
            m_objProcedure.AdministratingPrivilege = Me.AdministratingPrivilege
            m_objProcedure.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objProcedure
    End Function

    Public Function ORDERPAY() As Object Implements _PAYMENT.ORDERPAY
        If m_objOrderpay Is Nothing Then
            m_objOrderpay = New ORDERPAY()
            m_objOrderpay.EntityName = Me.EntityName
            m_objOrderpay.UserName = Me.UserName
            m_objOrderpay.FullUserName = Me.FullUserName
            m_objOrderpay.ServiceName = Me.ServiceName
            m_objOrderpay.FunctionName = Me.FunctionName
            m_objOrderpay.DsnFi = Me.DsnFi
            m_objOrderpay.DsnFiType = Me.DsnFiType
            m_objOrderpay.CPType = Me.CPType
            m_objOrderpay.CPName = Me.CPName
            m_objOrderpay.DbTO = Me.DbTO
            m_objOrderpay.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objOrderpay
    End Function
    Public Function CUTOFFTIME() As Object Implements _PAYMENT.CUTOFFTIME
        If m_objCutofftime Is Nothing Then
            m_objCutofftime = New CutOffTime()
            m_objCutofftime.EntityName = Me.EntityName
            m_objCutofftime.UserName = Me.UserName
            m_objCutofftime.FullUserName = Me.FullUserName
            m_objCutofftime.DsnFi = Me.DsnFi
            m_objCutofftime.DsnFiType = Me.DsnFiType
            m_objCutofftime.DbTO = Me.DbTO
            m_objCutofftime.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objCutofftime
    End Function
    ''' <summary>
    ''' HST builds a HISTORY object. HST and REPORT receive CPType without CPName. CPName goes only
    ''' to EXPORTATION, AP, IMPORTATION and ORDERPAY.
    ''' </summary>
    Public Function HST() As Object Implements _PAYMENT.HST
        If m_objHst Is Nothing Then
            m_objHst = New HISTORY()
            m_objHst.EntityName = Me.EntityName
            m_objHst.UserName = Me.UserName
            m_objHst.FullUserName = Me.FullUserName
            m_objHst.DsnFi = Me.DsnFi
            m_objHst.DsnFiType = Me.DsnFiType
            m_objHst.DbTO = Me.DbTO
            m_objHst.CPType = Me.CPType
            m_objHst.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objHst
    End Function
    Public Function REPORT() As Object Implements _PAYMENT.REPORT
        If m_objPayRpt Is Nothing Then
            m_objPayRpt = New PAYRPT()
            m_objPayRpt.EntityName = Me.EntityName
            m_objPayRpt.UserName = Me.UserName
            m_objPayRpt.FullUserName = Me.FullUserName
            m_objPayRpt.DsnFi = Me.DsnFi
            m_objPayRpt.DsnFiType = Me.DsnFiType
            m_objPayRpt.DbTO = Me.DbTO
            m_objPayRpt.CPType = Me.CPType
            m_objPayRpt.DbSessionInstructions = Me.DbSessionInstructions

        End If
        Return m_objPayRpt
    End Function

    ''' <summary>
    ''' THIRDPARTY builds a BENEFICIARY with a small set of settings: no DsnFiType, FullUserName or
    ''' ServiceName are passed.
    ''' </summary>
    Public Function THIRDPARTY() As Object Implements _PAYMENT.THIRDPARTY
        If m_objBenef Is Nothing Then
            m_objBenef = New BENEFICIARY
            m_objBenef.EntityName = Me.EntityName
            m_objBenef.UserName = Me.UserName
            m_objBenef.DsnFi = Me.DsnFi
            m_objBenef.DbTO = Me.DbTO
            m_objBenef.DbSessionInstructions = Dbsessioninstructions
        End If
        Return m_objBenef
    End Function

    ''' <summary>
    ''' MANDAT is the only accessor that passes ValidatingPrivilege. It is one of three, with
    ''' RECURRENCE and PARAMETERS, that pass FullEntityName.
    ''' </summary>
    Public Function MANDAT() As Object Implements _PAYMENT.MANDAT
        If m_objMandat Is Nothing Then
            m_objMandat = New MANDATS
            m_objMandat.EntityName = Me.EntityName
            m_objMandat.FullEntityName = Me.FullEntityName
            m_objMandat.UserName = Me.UserName
            m_objMandat.FullUserName = Me.FullUserName
            m_objMandat.DsnFi = Me.DsnFi
            m_objMandat.DsnFiType = Me.DsnFiType
            m_objMandat.DbTO = Me.DbTO
            m_objMandat.ValidatingPrivilege = Me.ValidatingPrivilege
            m_objMandat.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objMandat
    End Function
    ''' <summary>
    ''' No DbSessionInstructions is passed here, because the RECURRENCE class has no setter for it.
    ''' </summary>
    Public Function RECURRENCE() As Object Implements _PAYMENT.RECURRENCE
        If m_objRecurrence Is Nothing Then
            m_objRecurrence = New RECURRENCE
            m_objRecurrence.EntityName = Me.EntityName
            m_objRecurrence.FullEntityName = Me.FullEntityName
            m_objRecurrence.UserName = Me.UserName
            m_objRecurrence.FullUserName = Me.FullUserName
            m_objRecurrence.DsnFi = Me.DsnFi
            m_objRecurrence.DbTO = Me.DbTO
            m_objRecurrence.DsnFiType = Me.DsnFiType
        End If
        Return m_objRecurrence
    End Function

    ''' <summary>
    ''' RULES gets the data source type and session instructions but no full user name.
    ''' </summary>
    Public Function RULES() As Object Implements _PAYMENT.RULES
        If m_objRules Is Nothing Then
            m_objRules = New RULES
            m_objRules.EntityName = Me.EntityName
            m_objRules.UserName = Me.UserName
            m_objRules.DsnFi = Me.DsnFi
            m_objRules.DbTO = Me.DbTO
            m_objRules.DsnFiType = Me.DsnFiType
            m_objRules.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objRules
    End Function

    ''' <summary>
    ''' RTRN builds RTRANSACTIONS. It is one of five accessors, with EXPORTATION, CHANGE, CRM and
    ''' IMPORTATION, that pass both Dsn and ServiceName.
    ''' </summary>
    Public Function RTRN() As Object Implements _PAYMENT.RTRN
        If m_objRtrn Is Nothing Then
            m_objRtrn = New RTRANSACTIONS
            m_objRtrn.EntityName = Me.EntityName
            m_objRtrn.UserName = Me.UserName
            m_objRtrn.FullUserName = Me.FullUserName
            m_objRtrn.DsnFi = Me.DsnFi
            m_objRtrn.DbTO = Me.DbTO
            m_objRtrn.DsnFiType = Me.DsnFiType
            m_objRtrn.DbSessionInstructions = Me.DbSessionInstructions
            m_objRtrn.Dsn = Me.Dsn
            m_objRtrn.ServiceName = Me.ServiceName
        End If
        Return m_objRtrn
    End Function

    Public Function PARAMETERS() As Object Implements _PAYMENT.PARAMETERS
        If m_objParameters Is Nothing Then
            m_objParameters = New PARAM
            m_objParameters.EntityName = Me.EntityName
            m_objParameters.FullEntityName = Me.FullEntityName
            m_objParameters.UserName = Me.UserName
            m_objParameters.DsnFi = Me.DsnFi
            m_objParameters.DsnFiType = Me.DsnFiType
            m_objParameters.DbTO = Me.DbTO
            m_objParameters.EntityType = Me.EntityType
            m_objParameters.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objParameters
    End Function

    ''' <summary>
    ''' The properties are plain get/set pairs over the fields above, with no validation. A value
    ''' set here reaches a child only if that child is created afterwards.
    ''' </summary>
    Public Property EntityName() As String Implements _PAYMENT.EntityName
        Get
            Return m_strEntityName
        End Get
        Set(ByVal Value As String)
            m_strEntityName = Value
        End Set
    End Property

    ''' <summary>
    ''' UserName goes to every accessor except TOOLS and BATCH. EntityName goes to every accessor
    ''' except TOOLS.
    ''' </summary>
    Public Property UserName() As String Implements _PAYMENT.UserName
        Get
            Return m_strUserName
        End Get
        Set(ByVal Value As String)
            m_strUserName = Value
        End Set
    End Property

    Public Property FunctionName() As String Implements _PAYMENT.FunctionName
        Get
            Return m_strFunctionName
        End Get
        Set(ByVal Value As String)
            m_strFunctionName = Value
        End Set
    End Property

    Public Property DsnFi() As String Implements _PAYMENT.DsnFi
        Get
            Return m_strDsnFi
        End Get
        Set(ByVal Value As String)
            m_strDsnFi = Value
        End Set
    End Property

    ''' <summary>
    ''' DsnFiType goes to every accessor except TOOLS and THIRDPARTY.
    ''' </summary>
    Public Property DsnFiType() As Short Implements _PAYMENT.DsnFiType
        Get
            Return m_iDsnFiType
        End Get
        Set(ByVal Value As Short)
            m_iDsnFiType = Value
        End Set
    End Property

    ''' <summary>
    ''' FullUserName is not passed to BATCH, TOOLS, THIRDPARTY, RULES or PARAMETERS.
    ''' </summary>
    Public Property FullUserName() As String Implements _PAYMENT.FullUserName
        Get
            Return m_strFullUserName
        End Get
        Set(ByVal Value As String)
            m_strFullUserName = Value
        End Set
    End Property
    ''' <summary>
    ''' FullEntityName is read only by MANDAT, RECURRENCE and PARAMETERS.
    ''' </summary>
    Public Property FullEntityName() As String Implements _PAYMENT.FullEntityName
        Get
            Return m_strFullEntityName
        End Get
        Set(ByVal Value As String)
            m_strFullEntityName = Value
        End Set
    End Property

    ''' <summary>
    ''' ServiceName goes to EXPORTATION, CHANGE, CRM, IMPORTATION, PROCEDURE, ORDERPAY and RTRN.
    ''' </summary>
    Public Property ServiceName() As String Implements _PAYMENT.ServiceName
        Get
            Return m_strServiceName
        End Get
        Set(ByVal Value As String)
            m_strServiceName = Value
        End Set
    End Property

    Public Property AdministratingPrivilege() As Boolean Implements _PAYMENT.AdministratingPrivilege
        Get
            Return m_blnAdministratingPrivilege
        End Get
        Set(ByVal Value As Boolean)
            m_blnAdministratingPrivilege = Value
        End Set
    End Property

    Public Property ValidatingPrivilege() As Boolean Implements _PAYMENT.ValidatingPrivilege
        Get
            Return m_blnValidatingPrivilege
        End Get
        Set(ByVal Value As Boolean)
            m_blnValidatingPrivilege = Value
        End Set
    End Property

    Public Property InstallPath() As String Implements _PAYMENT.InstallPath
        Get
            Return m_strInstallPath
        End Get
        Set(ByVal Value As String)
            m_strInstallPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Dsn goes only to EXPORTATION, CHANGE, CRM, AP, IMPORTATION and RTRN.
    ''' </summary>
    Public Property Dsn() As String Implements _PAYMENT.Dsn
        Get
            Return m_strDsn
        End Get
        Set(ByVal Value As String)
            m_strDsn = Value
        End Set
    End Property

    ''' <summary>
    ''' DbTO is passed unchanged to every accessor except TOOLS. A child receives 0 when it is never
    ''' set.
    ''' </summary>
    Public Property DbTO() As Integer Implements _PAYMENT.DbTO
        Get
            Return m_iDbTO
        End Get
        Set(ByVal Value As Integer)
            m_iDbTO = Value
        End Set
    End Property
    Public Property CPType() As Short Implements _PAYMENT.CPType
        Get
            Return m_iCPType
        End Get
        Set(ByVal Value As Short)
            m_iCPType = Value
        End Set
    End Property

    Public Property CPName() As String Implements _PAYMENT.CPName
        Get
            Return m_strCPName
        End Get
        Set(ByVal Value As String)
            m_strCPName = Value
        End Set
    End Property

    ''' <summary>
    ''' DbSessionInstructions reaches every accessor except TOOLS and RECURRENCE.
    ''' </summary>
    Public Property DbSessionInstructions() As String Implements _PAYMENT.DbSessionInstructions
        Get
            Return m_strDbSessionInstructions
        End Get
        Set(ByVal Value As String)
            m_strDbSessionInstructions = Value
        End Set
    End Property
    Public Property EntityType() As Short Implements _PAYMENT.EntityType
        Get
            Return m_iEntityType
        End Get
        Set(ByVal Value As Short)
            m_iEntityType = Value
        End Set
    End Property

End Class
