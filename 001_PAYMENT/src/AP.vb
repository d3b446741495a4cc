' Groups APPURGE, APTASK, APSERIES and APRUN behind one COM object that inherits the PAYMENT
' settings. Each accessor creates its object on the first call and assigns it settings from this
' instance. It then caches the object, so every later call returns the same instance. Settings
' must therefore be in place before an accessor is first used. Later changes do not reach an
' object that already exists.
Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices
''' <summary>
''' ClassInterfaceType.None means COM clients see only the interfaces the class implements
''' explicitly, such as _AP, under the fixed Guid and ProgId.
''' </summary>
<ClassInterfaceAttribute(ClassInterfaceType.None), _
Guid("F02270B4-3E24-4b60-A743-98D97D91D75A"), _
ProgId("PAYMENT.AP")> _
Public Class AP
    Inherits PAYMENT
    Implements _AP

    Private m_objApPurge As APPURGE = Nothing
    Private m_objApTask As APTASK = Nothing
    Private m_objApSeries As APSERIES = Nothing
    Private m_objApRun As APRUN = Nothing

    Public Function APPURGE() As Object Implements _AP.APPURGE
        If m_objApPurge Is Nothing Then
            m_objApPurge = New APPURGE()
            m_objApPurge.EntityName = Me.EntityName
            m_objApPurge.UserName = Me.UserName
            m_objApPurge.DsnFi = Me.DsnFi
            m_objApPurge.DbTO = Me.DbTO
            m_objApPurge.DbSessionInstructions = Me.dbsessioninstructions
        End If
        Return m_objApPurge
    End Function

    Public Function APTASK() As Object Implements _AP.APTASK
        If m_objApTask Is Nothing Then
            m_objApTask = New APTASK()
            m_objApTask.EntityName = Me.EntityName
            m_objApTask.UserName = Me.UserName
            m_objApTask.DsnFi = Me.DsnFi
            m_objApTask.DbTO = Me.DbTO
            m_objApTask.DbSessionInstructions = Me.DbSessionInstructions

        End If
        Return m_objApTask
    End Function

    Public Function APSERIES() As Object Implements _AP.APSERIES
        If m_objApSeries Is Nothing Then
            m_objApSeries = New APSERIES()
            m_objApSeries.EntityName = Me.EntityName
            m_objApSeries.UserName = Me.UserName
            m_objApSeries.DsnFi = Me.DsnFi
            m_objApSeries.FullUserName = Me.FullUserName
            m_objApSeries.DbTO = Me.DbTO
            m_objApSeries.CPType = Me.CPType
            m_objApSeries.CPName = Me.CPName
            m_objApSeries.DbSessionInstructions = Me.DbSessionInstructions
        End If
        Return m_objApSeries
    End Function

    ''' <summary>
    ''' APRUN is the only object here that also gets DsnFiType and Dsn. APSERIES alone gets
    ''' FullUserName, CPType and CPName.
    ''' </summary>
    Public Function APRUN() As Object Implements _AP.APRUN
        If m_objApRun Is Nothing Then
            m_objApRun = New APRUN()
            m_objApRun.EntityName = Me.EntityName
            m_objApRun.UserName = Me.UserName
            m_objApRun.DsnFi = Me.DsnFi
            m_objApRun.DsnFiType = Me.DsnFiType
            m_objApRun.DbTO = Me.DbTO
            m_objApRun.Dsn = Me.Dsn
            m_objApRun.DbSessionInstructions = Me.DbSessionInstructions

        End If
        Return m_objApRun
    End Function

End Class
