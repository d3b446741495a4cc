' Exposes the import steps to COM clients: reading records from an XML file, enrichment, checking,
' beneficiary processing and checking a reject file. Each method forwards to an inherited Impl
' member. Only RecordFromXmlFile does work of its own: it resets its out-count and converts the
' Long total into its Integer result. SetCtrlLevel maps an integer level to a Boolean, and the
' other setters copy settings into inherited members.
Imports System.Runtime.InteropServices

''' <summary>
''' Same COM wiring as the other payment classes, reached through _IMP.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.IMP")> _
<Guid("C8772EAB-471D-4A6B-AB46-5902CE24BEAE")> _
Public Class IMP
    Inherits ImplIMP
    Implements _IMP
#Region "RecordFromXmlFile"
    ''' <summary>
    ''' Two counts come out of this method: p_iNbOfRecord through the ByRef parameter and
    ''' l_lngNbOfRecord as the return value.
    ''' </summary>
    Public Function RecordFromXmlFile(ByVal p_strVirType As String, ByVal p_strLevel As String, ByVal p_strXmlFile As String, ByRef p_iNbOfRecord As Integer) As Integer Implements _IMP.RecordFromXmlFile
        Dim l_lngNbOfRecord As Long

        ' Discards whatever the caller passed in, so the reported count starts at 0 rather than at
        ' a stale value.
        p_iNbOfRecord = 0
        ' l_lngNbOfRecord is a Long local that starts at 0, so if the base method leaves it unset
        ' the function returns 0.
        ImplRecordFromXmlFile(p_strVirType, p_strLevel, p_strXmlFile, p_iNbOfRecord, l_lngNbOfRecord)
        ' Returning a Long from an Integer function is an implicit narrowing conversion. A total
        ' above 2,147,483,647, such as 3,000,000,000, would throw OverflowException here.
        RecordFromXmlFile = l_lngNbOfRecord
    End Function
#End Region

#Region "Enrichment"
    ''' <summary>
    ''' The model options arrive as strings and pass through unconverted. p_strRptFileName is
    ''' forwarded as the caller's variable, so a report name the base method writes through a ByRef
    ''' parameter reaches the caller.
    ''' </summary>
    Public Function Enrichment(ByVal p_strVirType As String, ByVal p_lngIdBatch As Long, ByVal p_strApplyModelForNocat As String, ByVal p_strModelForNocat As String, ByVal p_strForceModelValues As String, ByVal p_strApplyModel As String, ByRef p_strRptFileName As String) As Boolean Implements _IMP.Enrichment
        Enrichment = ImplEnrichment(p_strVirType, p_lngIdBatch, p_strApplyModelForNocat, p_strModelForNocat, p_strForceModelValues, p_strApplyModel, p_strRptFileName)
    End Function
#End Region

#Region "Check"
    Public Function Check(ByVal p_strVirType As String, ByVal p_lngIdBatch As Long, ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByVal p_strLevel As String, ByVal p_strXmlRejectFile As String) As Boolean Implements _IMP.Check
        Check = ImplCheck(p_strVirType, p_lngIdBatch, p_strRptRejectFile, p_strRptSuccessFile, p_strLevel, p_strXmlRejectFile)
    End Function
#End Region

#Region "Benef"
    ''' <summary>
    ''' The three optional arguments default to "N", "N" and 0 when a COM caller omits them. The
    ''' success, modified and rejected counts are forwarded as the caller's variables.
    ''' </summary>
    Public Function Benef(ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByVal p_iConvRIB As Integer, ByRef p_iNbOfSucc As Integer, ByRef p_iNbOfMod As Integer, ByRef p_iNbOfRej As Integer, ByVal p_strXmlFile As String, Optional ByVal p_strDeductBic As String = "N", Optional ByVal p_strReplace As String = "N", Optional ByVal p_iIBANStrict As Short = 0) As Boolean Implements _IMP.Benef
        Benef = ImplBenef(p_strRptRejectFile, p_strRptSuccessFile, p_iConvRIB, p_iNbOfSucc, p_iNbOfMod, p_iNbOfRej, p_strXmlFile, p_strDeductBic, p_strReplace, p_iIBANStrict)
    End Function
#End Region

#Region "Auto-Enrichment"
    ''' <summary>
    ''' Reports only modified and rejected counts, with no success count and none of Benef's option
    ''' arguments.
    ''' </summary>
    Public Function BenefFromRCD(ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByRef p_iNbOfMod As Integer, ByRef p_iNbOfRej As Integer, ByVal p_strXmlFile As String) As Boolean Implements _IMP.BenefFromRCD
        BenefFromRCD = ImplBenefFromRCD(p_strRptRejectFile, p_strRptSuccessFile, p_iNbOfMod, p_iNbOfRej, p_strXmlFile)
    End Function
#End Region

#Region "Check Error File"
    Public Function CheckErr(ByVal p_strXmlRejectFile As String) As Integer Implements _IMP.CheckErr
        CheckErr = ImplCheckErr(p_strXmlRejectFile)
    End Function
#End Region

    Public WriteOnly Property EntityName() As String Implements _IMP.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _IMP.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property

    Public WriteOnly Property FullUserName() As String Implements _IMP.FullUserName
        Set(ByVal Value As String)
            FullUser_Name = Value
        End Set
    End Property
    ''' <summary>
    ''' Only exactly 1 turns strict control on: 1 sets SetStrictCtrl True, while 0, 2 or -1 all set
    ''' it False.
    ''' </summary>
    Public WriteOnly Property SetCtrlLevel() As Integer Implements _IMP.SetCtrlLevel
        Set(ByVal Value As Integer)
            If Value = 1 Then SetStrictCtrl = True Else SetStrictCtrl = False
        End Set

    End Property
    Public WriteOnly Property DsnFi() As String Implements _IMP.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set
    End Property
    Public WriteOnly Property Dsn() As String Implements _IMP.Dsn
        Set(ByVal Value As String)
            Dsn_App = Value
        End Set
    End Property
    Public WriteOnly Property ServiceName() As String Implements _IMP.ServiceName
        Set(ByVal Value As String)
            Service_Name = Value
        End Set
    End Property
    Public WriteOnly Property TypeImp() As String Implements _IMP.TypeImp
        Set(ByVal Value As String)
            Type_Imp = Value
        End Set
    End Property

    Public WriteOnly Property ImpConfigFile() As String Implements _IMP.ImpConfigFile
        Set(ByVal Value As String)
            Imp_ConfigFile = Value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _IMP.DbTO
        Set(ByVal Value As Integer)
            Db_To = Value
        End Set
    End Property

    Public WriteOnly Property CPType() As Short Implements _IMP.CPType
        Set(ByVal Value As Short)
            CP_Type = Value
        End Set
    End Property

    Public WriteOnly Property CPName() As String Implements _IMP.CPName
        Set(ByVal Value As String)
            CP_Name = Value
        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _IMP.DbSessionInstructions
        Set(ByVal Value As String)
            DbSession_Instructions = Value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _IMP.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property

    Public WriteOnly Property GenRpt() As Boolean Implements _IMP.GenRpt
        Set(ByVal Value As Boolean)
            Gen_Rpt = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the inherited SetCtrlDateExec member, not a member named after the property.
    ''' </summary>
    Public WriteOnly Property CtrlDateExec() As Boolean Implements _IMP.CtrlDateExec
        Set(ByVal Value As Boolean)
            SetCtrlDateExec = Value
        End Set
    End Property

End Class
