' Groups RPObjectif and RPSchema behind one COM object that inherits PAYMENT. Each accessor
' creates its object on the first call, assigns it this instance's settings and caches it for
' later calls. Settings must therefore be in place before the first call, and a later change is
' not passed on. PAYMENT.RP supplies exactly the settings used here.
Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices
<ClassInterfaceAttribute(ClassInterfaceType.None), _
Guid("32FAA694-C0CC-4862-AB96-4D6D793C5EB6"), _
ProgId("PAYMENT.RP")> _
Public Class RP
    Inherits PAYMENT
    Implements _RP

    Private m_objRpObjectif As RPObjectif = Nothing
    Private m_objRpSchema As RPSchema = Nothing

    Public Function RPObjectif() As Object Implements _RP.RPObjectif
        If m_objRpObjectif Is Nothing Then
            m_objRpObjectif = New RPObjectif()
            m_objRpObjectif.EntityName = Me.EntityName
            m_objRpObjectif.UserName = Me.UserName
            m_objRpObjectif.DsnFi = Me.DsnFi
            m_objRpObjectif.DsnFiType = Me.DsnFiType
            m_objRpObjectif.DbTO = Me.DbTO
            m_objRpObjectif.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objRpObjectif
    End Function

    ''' <summary>
    ''' RPSchema alone also receives FullUserName.
    ''' </summary>
    Public Function RPSchema() As Object Implements _RP.RPSchema
        If m_objRpSchema Is Nothing Then
            m_objRpSchema = New RPSchema()
            m_objRpSchema.EntityName = Me.EntityName
            m_objRpSchema.UserName = Me.UserName
            m_objRpSchema.FullUserName = Me.FullUserName
            m_objRpSchema.DsnFi = Me.DsnFi
            m_objRpSchema.DsnFiType = Me.DsnFiType
            m_objRpSchema.DbTO = Me.DbTO
            m_objRpSchema.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objRpSchema
    End Function

End Class
