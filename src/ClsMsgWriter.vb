' Message bus between the controls. Every control holds its own ClsMsgWriter; Register adds it to
' one shared list and Unregister takes it out again. Send raises the event that fits the message
' type (EventMsg, ActionMsg or ScrollMsg) on every registered writer, so a message sent from one
' control reaches the handlers of all the others. The events are raised on the sender's thread.

Public Class ClsMsgWriter

    Private Shared ReadOnly Log As log4net.ILog = log4net.LogManager.GetLogger(GetType(ClsMsgWriter))

    ''' <summary>
    ''' The writers that receive messages; shared by all instances.
    ''' </summary>
    Private Shared ReadOnly RegisteredWriters As New List(Of ClsMsgWriter)

    Public Enum MessageArg
        EventType
        ActionType
        ScrollType
    End Enum

    Public Event EventMsg(sender As Object, e As EventArgsMessage)
    Public Event ActionMsg(sender As Object, e As EventArgsMessage)
    Public Event ScrollMsg(sender As Object, e As EventArgsMessage)

    Public Sub Register()
        SyncLock RegisteredWriters
            If Not RegisteredWriters.Contains(Me) Then RegisteredWriters.Add(Me)
        End SyncLock
    End Sub

    Public Sub Unregister()
        SyncLock RegisteredWriters
            RegisteredWriters.Remove(Me)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sends a message whose type is given by name: "Event", "Action" or "Scroll".
    ''' </summary>
    Public Sub Send(type As String, key As String, stringValue1 As String, stringValue2 As String)
        Select Case type
            Case "Action"
                Send(MessageArg.ActionType, key, stringValue1, stringValue2)
            Case "Scroll"
                Send(MessageArg.ScrollType, key, stringValue1, stringValue2)
            Case Else
                Send(MessageArg.EventType, key, stringValue1, stringValue2)
        End Select
    End Sub

    Public Sub Send(type As MessageArg, key As String, stringValue1 As String, stringValue2 As String)
        Dispatch(type, New EventArgsMessage(key, stringValue1, stringValue2, Nothing))
    End Sub

    Public Sub Send(type As MessageArg, key As String, objectValue As Object)
        Dispatch(type, New EventArgsMessage(key, "", "", objectValue))
    End Sub

    Private Sub Dispatch(type As MessageArg, e As EventArgsMessage)
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "Send " & type.ToString & ": " & e.Key, Nothing)
        Dim receivers As ClsMsgWriter()
        SyncLock RegisteredWriters
            receivers = RegisteredWriters.ToArray()
        End SyncLock
        For Each writer As ClsMsgWriter In receivers
            Select Case type
                Case MessageArg.ActionType
                    writer.RaiseActionMsg(Me, e)
                Case MessageArg.ScrollType
                    writer.RaiseScrollMsg(Me, e)
                Case Else
                    writer.RaiseEventMsg(Me, e)
            End Select
        Next
    End Sub

    Private Sub RaiseEventMsg(sender As Object, e As EventArgsMessage)
        RaiseEvent EventMsg(sender, e)
    End Sub

    Private Sub RaiseActionMsg(sender As Object, e As EventArgsMessage)
        RaiseEvent ActionMsg(sender, e)
    End Sub

    Private Sub RaiseScrollMsg(sender As Object, e As EventArgsMessage)
        RaiseEvent ScrollMsg(sender, e)
    End Sub

End Class
