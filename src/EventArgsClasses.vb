' The event argument classes that the message bus (ClsMsgWriter), the download (ClsDownload) and
' the action buttons (CtlAction) hand to their handlers.

Public Class EventArgsMessage
    Inherits EventArgs

    ''' <summary>
    ''' Handlers choose what to do by Key, for example a package file name or "ButCan.Enable" as
    ''' sent in the tests.
    ''' </summary>
    Public ReadOnly Property Key As String
    Public ReadOnly Property StringValue1 As String
    Public ReadOnly Property StringValue2 As String
    ''' <summary>
    ''' Only the object overload of ClsMsgWriter.Send fills this. The string overloads leave it
    ''' Nothing, and the object overload sets both strings to "".
    ''' </summary>
    Public ReadOnly Property ObjectValue As Object

    Public Sub New(key As String, stringValue1 As String, stringValue2 As String, objectValue As Object)
        Me.Key = key
        Me.StringValue1 = stringValue1
        Me.StringValue2 = stringValue2
        Me.ObjectValue = objectValue
    End Sub
End Class

Public Class EventArgsString
    Inherits EventArgs

    Public ReadOnly Property StringValue As String

    Public Sub New(stringValue As String)
        Me.StringValue = stringValue
    End Sub
End Class

Public Class EventArgsInteger
    Inherits EventArgs

    Public ReadOnly Property IntegerValue As Integer

    Public Sub New(integerValue As Integer)
        Me.IntegerValue = integerValue
    End Sub
End Class

Public Class EventArgsProgress
    Inherits EventArgs

    ''' <summary>
    ''' Bytes received so far and the expected total, as handed to progress handlers.
    ''' </summary>
    Public ReadOnly Property CurrentBytes As Long
    Public ReadOnly Property TotalBytes As Long

    Public Sub New(currentBytes As Long, totalBytes As Long)
        Me.CurrentBytes = currentBytes
        Me.TotalBytes = totalBytes
    End Sub
End Class

Public Class EventArgsFinishDownload
    Inherits EventArgs

    ''' <summary>
    ''' The tests expect True after a complete transfer and False after a broken one.
    ''' </summary>
    Public ReadOnly Property BoolValue As Boolean
    Public ReadOnly Property Exception As Exception
    Public ReadOnly Property StringValue As String
    Public ReadOnly Property IntegerValue As Integer

    Public Sub New(boolValue As Boolean, exception As Exception, stringValue As String, integerValue As Integer)
        Me.BoolValue = boolValue
        Me.Exception = exception
        Me.StringValue = stringValue
        Me.IntegerValue = integerValue
    End Sub
End Class
