' STAND-IN for the flight simulator's managed client library (Microsoft.FlightSimulator.SimConnect),
' which no package registry serves. The simulator is a host program and is not rebuilt here: this
' holds only the members that the panel's Form.simconnect.vb calls. No simulator is behind it: the
' constructor succeeds, every call is accepted and does nothing, and no event is ever raised.
Imports System.Threading

''' <summary>
''' Enumerations, message classes and a SimConnect class carry just the names and signatures the
''' panel compiles against, so it builds and runs with no simulator present.
''' </summary>
Public Enum SIMCONNECT_DATATYPE
    FLOAT64
    STRING256
End Enum

Public Enum SIMCONNECT_PERIOD
    ONCE
    VISUAL_FRAME
    SECOND
End Enum

Public Enum SIMCONNECT_DATA_REQUEST_FLAG
    [DEFAULT]
End Enum

Public Enum SIMCONNECT_EVENT_FLAG
    GROUPID_IS_PRIORITY
End Enum

Public Enum SIMCONNECT_SIMOBJECT_TYPE
    AIRCRAFT
End Enum

Public Class SIMCONNECT_RECV
End Class

Public Class SIMCONNECT_RECV_OPEN
    Inherits SIMCONNECT_RECV
End Class

Public Class SIMCONNECT_RECV_EXCEPTION
    Inherits SIMCONNECT_RECV
End Class

Public Class SIMCONNECT_RECV_EVENT
    Inherits SIMCONNECT_RECV
    Public uEventID As UInteger
    Public dwData As UInteger
End Class

Public Class SIMCONNECT_RECV_SIMOBJECT_DATA
    Inherits SIMCONNECT_RECV
    Public dwRequestID As UInteger
    Public dwData As Object()
End Class

Public Class SIMCONNECT_RECV_SIMOBJECT_DATA_BYTYPE
    Inherits SIMCONNECT_RECV_SIMOBJECT_DATA
End Class

Public Class SimConnect
    Implements IDisposable

    Public Const SIMCONNECT_GROUP_PRIORITY_HIGHEST As UInteger = 1

    Public Delegate Sub RecvOpenEventHandler(sender As SimConnect, data As SIMCONNECT_RECV_OPEN)
    Public Delegate Sub RecvQuitEventHandler(sender As SimConnect, data As SIMCONNECT_RECV)
    Public Delegate Sub RecvExceptionEventHandler(sender As SimConnect, data As SIMCONNECT_RECV_EXCEPTION)
    Public Delegate Sub RecvEventEventHandler(sender As SimConnect, data As SIMCONNECT_RECV_EVENT)
    Public Delegate Sub RecvSimobjectDataEventHandler(sender As SimConnect, data As SIMCONNECT_RECV_SIMOBJECT_DATA)
    Public Delegate Sub RecvSimobjectDataBytypeEventHandler(sender As SimConnect, data As SIMCONNECT_RECV_SIMOBJECT_DATA_BYTYPE)

    Public Event OnRecvOpen As RecvOpenEventHandler
    Public Event OnRecvQuit As RecvQuitEventHandler
    Public Event OnRecvException As RecvExceptionEventHandler
    Public Event OnRecvEvent As RecvEventEventHandler
    Public Event OnRecvSimobjectData As RecvSimobjectDataEventHandler
    Public Event OnRecvSimobjectDataBytype As RecvSimobjectDataBytypeEventHandler

    ''' <summary>
    ''' The real constructor throws a COMException when it cannot reach a running simulator; this
    ''' one returns normally, so a connect attempt always looks successful.
    ''' </summary>
    Public Sub New(szName As String, hWnd As IntPtr, UserEventWin32 As UInteger, hEventHandle As WaitHandle, ConfigIndex As UInteger)
    End Sub

    Public Sub AddToDataDefinition(DefineID As [Enum], DatumName As String, UnitsName As String, DatumType As SIMCONNECT_DATATYPE, fEpsilon As Single, DatumID As UInteger)
    End Sub

    Public Sub RegisterDataDefineStruct(Of T)(dwID As [Enum])
    End Sub

    Public Sub RequestDataOnSimObject(RequestID As [Enum], DefineID As [Enum], ObjectID As UInteger, Period As SIMCONNECT_PERIOD, Flags As SIMCONNECT_DATA_REQUEST_FLAG, origin As UInteger, interval As UInteger, limit As UInteger)
    End Sub

    Public Sub RequestDataOnSimObjectType(RequestID As [Enum], DefineID As [Enum], dwRadiusMeters As UInteger, type As SIMCONNECT_SIMOBJECT_TYPE)
    End Sub

    Public Sub SetDataOnSimObject(DefineID As [Enum], ObjectID As UInteger, Flags As UInteger, pDataSet As Object)
    End Sub

    Public Sub SubscribeToSystemEvent(EventID As [Enum], SystemEventName As String)
    End Sub

    Public Sub MapClientEventToSimEvent(EventID As [Enum], EventName As String)
    End Sub

    Public Sub AddClientEventToNotificationGroup(GroupID As [Enum], EventID As [Enum], bMaskable As Boolean)
    End Sub

    Public Sub SetNotificationGroupPriority(GroupID As [Enum], uPriority As UInteger)
    End Sub

    Public Sub MapInputEventToClientEvent(GroupID As [Enum], szInputDefinition As String, DownEventID As [Enum], DownValue As UInteger, UpEventID As [Enum], UpValue As UInteger, bMaskable As Boolean)
    End Sub

    Public Sub SetInputGroupState(GroupID As [Enum], dwState As UInteger)
    End Sub

    Public Sub SetInputGroupPriority(GroupID As [Enum], uPriority As UInteger)
    End Sub

    Public Sub RemoveInputEvent(GroupID As [Enum], szInputDefinition As String)
    End Sub

    Public Sub TransmitClientEvent(ObjectID As UInteger, EventID As [Enum], dwData As UInteger, GroupID As [Enum], Flags As SIMCONNECT_EVENT_FLAG)
    End Sub

    Public Sub FlightSave(szFileName As String, szTitle As String, szDescription As String, Flags As UInteger)
    End Sub

    ''' <summary>
    ''' The real ReceiveMessage dispatches queued messages to the OnRecv events; this one returns
    ''' without raising any.
    ''' </summary>
    Public Sub ReceiveMessage()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
