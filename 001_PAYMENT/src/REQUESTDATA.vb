' Key-value bag that COM callers fill and pass as Object to methods such as
' APSERIES.ChgStatusSerie and RECURRENCE.MdfVirRec, which cast it back. It wraps a Hashtable.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
<ClassInterfaceAttribute(ClassInterfaceType.None), _
Guid("428FEA8E-CE3A-4830-A0A3-500740C811D2"), _
ProgId("PAYMENT.REQUESTDATA")> _
Public Class REQUESTDATA
    Implements _REQUESTDATA

    Private m_hashTable As New Hashtable

    ''' <summary>
    ''' A repeated key is ignored, so Add("a",1) then Add("a",2) keeps 1 rather than throwing as
    ''' Hashtable.Add would. Item overwrites.
    ''' </summary>
    Public Sub Add(ByVal p_Key As Object, ByVal p_Value As Object) Implements _REQUESTDATA.Add
        If Not m_hashTable.ContainsKey(p_Key) Then
            m_hashTable.Add(p_Key, p_Value)
        End If
    End Sub

    Public Overloads ReadOnly Property Keys() As Object
        Get
            Return m_hashTable.Keys
        End Get
    End Property

    Public Function ContainsKey(ByVal p_Key As Object) As Boolean Implements _REQUESTDATA.ContainsKey
        Return m_hashTable.ContainsKey(p_Key)
    End Function

    ''' <summary>
    ''' Reading a missing key returns Nothing.
    ''' </summary>
    Default Public Overloads Property Item(ByVal p_Key As Object) As Object Implements _REQUESTDATA.Item
        Get
            Return m_hashTable(p_Key)
        End Get
        Set(ByVal Value As Object)
            m_hashTable(p_Key) = Value
        End Set
    End Property

End Class
