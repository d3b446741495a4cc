' Exposes export work to COM clients: building intermediate, GenXuPrevFile and GenMdteExternFile
' output files from a request, creating and updating export models, and running an XSLT
' transformation. Each method forwards to an inherited member and casts the late-bound request
' object to REQUESTDATA where one is taken. The write-only properties fill inherited members with
' connection, user, counterparty and export settings.
Imports System.Runtime.InteropServices

''' <summary>
''' No generated class interface, so COM clients use _EXP, created by the ProgId shown and
''' registered under a fixed Guid.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.EXP")> _
<Guid("2F4DB66A-2B9B-4620-B6F3-5BFF6A80B0B0")> _
Public Class EXP
    Inherits ImplEXP
    Implements _EXP

#Region "Intermediate File Generation"
    ''' <summary>
    ''' p_strXmlFile is passed as given. The cast throws InvalidCastException if p_oValues is not a
    ''' REQUESTDATA.
    ''' </summary>
    Public Sub GenIntermediateFile(ByVal p_strXmlFile As String, ByRef p_oValues As Object) Implements _EXP.GenIntermediateFile
        ImplGenIntermediateFile(p_strXmlFile, CType(p_oValues, REQUESTDATA))
    End Sub
#End Region
#Region "Create Model"
    ''' <summary>
    ''' p_strDefaultModel is optional, and an empty string is forwarded when it is omitted. The
    ''' Integer result comes straight from ImplCreateModel.
    ''' </summary>
    Public Function CreateModel(ByVal p_strModelName As String, ByVal p_strDataType As String, ByVal p_strTransType As String, ByVal p_strListSelected As String, Optional ByVal p_strDefaultModel As String = "") As Integer Implements _EXP.CreateModel
        CreateModel = ImplCreateModel(p_strModelName, p_strDataType, p_strTransType, p_strListSelected, p_strDefaultModel)
    End Function
#End Region
#Region "Update Model"
    ''' <summary>
    ''' Takes the model id as a string, not as the Integer that CreateModel returns, so a caller
    ''' holding that result passes it here as text.
    ''' </summary>
    Public Sub UpdateModel(ByVal p_strId As String, ByVal p_strListSelected As String, Optional ByVal p_strDefaultModel As String = "") Implements _EXP.UpdateModel
        ImplUpdateModel(p_strId, p_strListSelected, p_strDefaultModel)
    End Sub
#End Region

    Public Sub GenXuPrevFile(ByVal p_strXuFile As String, ByRef p_oValues As Object) Implements _EXP.GenXuPrevFile
        ImplGenXuPrevFile(p_strXuFile, CType(p_oValues, REQUESTDATA))
    End Sub
    ''' <summary>
    ''' Exposed as XslTransformProcess but calls MyBase.XslCompiledTransformProcess, so the base
    ''' implementation runs even if a derived class overrides it. The Boolean comes back unchanged.
    ''' </summary>
    Public Overloads Function XslTransformProcess(ByVal p_xsltFileName As String, ByVal p_xmlFileName As String, ByVal p_OutFileName As String) As Boolean Implements _EXP.XslTransformProcess
        Return MyBase.XslCompiledTransformProcess(p_xsltFileName, p_xmlFileName, p_OutFileName)
    End Function
    Public Sub GenMdteExternFile(ByVal p_strExternFile As String, ByRef p_oValues As Object) Implements _EXP.GenMdteExternFile
        ImplGenMdteExternFile(p_strExternFile, CType(p_oValues, REQUESTDATA))
    End Sub
    ''' <summary>
    ''' As in the other payment classes, settings are write-only and land in inherited members.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _EXP.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _EXP.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property

    Public WriteOnly Property FullUserName() As String Implements _EXP.FullUserName
        Set(ByVal Value As String)
            FullUser_Name = Value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _EXP.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set
    End Property

    Public WriteOnly Property Dsn() As String Implements _EXP.Dsn
        Set(ByVal Value As String)
            Dsn_App = Value
        End Set
    End Property


    Public WriteOnly Property FunctionName() As String Implements _EXP.FunctionName
        Set(ByVal Value As String)
            Function_Name = Value
        End Set
    End Property

    Public WriteOnly Property ExpModExpField() As String Implements _EXP.ExpModExpField
        Set(ByVal Value As String)
            Exp_ModExpField = Value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _EXP.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _EXP.DbTO
        Set(ByVal Value As Integer)
            Db_To = Value
        End Set
    End Property

    Public WriteOnly Property CPType() As Short Implements _EXP.CPType
        Set(ByVal Value As Short)
            CP_Type = Value
        End Set
    End Property

    Public WriteOnly Property CPName() As String Implements _EXP.CPName
        Set(ByVal Value As String)
            CP_Name = Value
        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _EXP.DbSessionInstructions
        Set(ByVal Value As String)
            DbSession_Instructions = Value
        End Set
    End Property

    Public WriteOnly Property ServiceName() As String Implements _EXP.ServiceName
        Set(ByVal Value As String)
            Service_Name = Value
        End Set
    End Property

    Public WriteOnly Property EntityType() As Short Implements _EXP.EntityType
        Set(value As Short)
            Entity_Type = value
        End Set
    End Property
End Class
