' Stand-in for the Windows API Code Pack's taskbar progress (Microsoft.WindowsAPICodePack.Taskbar),
' which is not to be had here. It holds only the members that CtlInstall calls and keeps the last
' progress value and state that the program set; no taskbar shows them.

Namespace Taskbar

    Public Enum TaskbarProgressBarState
        NoProgress = 0
        Indeterminate = 1
        Normal = 2
        [Error] = 4
        Paused = 8
    End Enum

    Public Class TaskbarManager

        Private Shared ReadOnly TheInstance As New TaskbarManager

        Private _value As Integer
        Private _maximum As Integer
        Private _state As TaskbarProgressBarState = TaskbarProgressBarState.NoProgress

        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return True
            End Get
        End Property

        Public Shared ReadOnly Property Instance As TaskbarManager
            Get
                Return TheInstance
            End Get
        End Property

        Public Sub SetProgressValue(currentValue As Integer, maximumValue As Integer)
            _value = currentValue
            _maximum = maximumValue
        End Sub

        Public Sub SetProgressState(state As TaskbarProgressBarState)
            _state = state
        End Sub

    End Class

End Namespace
