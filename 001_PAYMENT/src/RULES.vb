' Exposes rule lookups to COM through _RULES, and each lookup is answered by an Impl routine of
' the base class. Settings are stored through write-only properties into inherited fields.
Imports System.Runtime.InteropServices

<Guid("6A205582-7AEF-4016-939C-7224436D01AC")> _
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.RULES")> _
Public Class RULES
    Inherits ImplRULES
    Implements _RULES


    Public Overloads Function ExistSeries(ByVal p_strVirType As String) As Boolean Implements _RULES.ExistSeries
        Return MyBase.ImplExistSeries(p_strVirType)
    End Function


    ''' <summary>
    ''' This method has no Implements clause, so it is not part of _RULES. COM clients see only that
    ''' interface and cannot call it. It can be reached from .NET code holding a RULES reference.
    ''' </summary>
    Public Overloads Function GetVirTypeByFunc(ByVal p_strFunc As String) As String
        Return MyBase.ImplGetVirTypeByFunc(p_strFunc)
    End Function


    ''' <summary>
    ''' Returns the base's Boolean as is, and the type string is forwarded without any check.
    ''' </summary>
    Public Function ExistRecur(ByVal p_strVirType As String) As Boolean Implements _RULES.ExistRecur
        Return MyBase.ImplExistRecur(p_strVirType)
    End Function

    Public WriteOnly Property EntityName() As String Implements _RULES.EntityName
        Set(ByVal value As String)
            Entity_Name = value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _RULES.UserName
        Set(ByVal value As String)
            User_Name = value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _RULES.DsnFi
        Set(ByVal value As String)
            Dsn_Fi = value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _RULES.DsnFiType
        Set(ByVal value As Short)
            Dsn_FiType = value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _RULES.DbTO
        Set(ByVal value As Integer)
            Db_To = value
        End Set
    End Property

    ''' <summary>
    ''' This setting is stored like the others, so the last value assigned before a call is the one
    ''' in the field when that call runs.
    ''' </summary>
    Public WriteOnly Property DbSessionInstructions() As String Implements _RULES.DbSessionInstructions
        Set(ByVal value As String)
            DbSession_Instructions = value
        End Set
    End Property

End Class
