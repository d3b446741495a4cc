' Exposes schema runs and simulations to COM through _RPSchema. Each call converts its Variant
' arguments and passes them to the base class's Impl routine. Configuration, including the full
' user name, is set through write-only properties. These properties store into inherited fields,
' so the values stay on the instance for every later call.
Imports System.Runtime.InteropServices

<Guid("F3C9AC8E-D7E8-49f3-9847-8DA03CE36AD2")> _
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.RPSchema")> _
Public Class RPSchema
    Inherits ImplRPSchema
    Implements _RPSchema

    Public Overloads Function RunSimulations(ByRef p_arrIDSCH As Object, ByRef p_IDBATCH As Object, ByRef p_sXMLReturn As String) As Boolean Implements _RPSchema.RunSimulations
        ' The schema argument goes through CStr and the batch through CInt, so either conversion
        ' can throw before the base runs. p_sXMLReturn is handed over unconverted. It is the only
        ' argument through which the base can pass text back, if it takes it by reference.
        Return MyBase.ImpRunSimulations(CStr(p_arrIDSCH), CInt(p_IDBATCH), p_sXMLReturn)
    End Function

    Public Overloads Function RunSchema(ByRef p_IDSCH As Object, ByRef p_IDBATCH As Object, ByRef p_sXMLReturn As String) As Boolean Implements _RPSchema.RunSchema
        Return MyBase.ImplRunSchema(CInt(p_IDSCH), CInt(p_IDBATCH), p_sXMLReturn)
    End Function

    Public WriteOnly Property EntityName() As String Implements _RPSchema.EntityName
        Set(ByVal value As String)
            Entity_Name = value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _RPSchema.UserName
        Set(ByVal value As String)
            User_Name = value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _RPSchema.DsnFi
        Set(ByVal value As String)
            Dsn_Fi = value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _RPSchema.DsnFiType
        Set(ByVal value As Short)
            Dsn_FiType = value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _RPSchema.DbTO
        Set(ByVal value As Integer)
            Db_To = value
        End Set
    End Property

    Public WriteOnly Property FullUserName() As String Implements _RPSchema.FullUserName
        Set(ByVal value As String)
            FullUser_Name = value
        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _RPSchema.DbSessionInstructions
        Set(ByVal value As String)
            DbSession_Instructions = value
        End Set
    End Property
End Class
