' Shows install and download progress in a user control with two progress bars, a packet counter,
' a size label and a title label, and mirrors the total bar on the Windows taskbar. The host calls
' SetTotalNumberAndSize first, then passes byte counts to Progress during downloads. String-keyed
' messages from ClsMsgWriter advance the packet counter, reset the view or force 100 percent. The
' packet counts, summed bytes and last byte count of the current packet are fields shared by the
' event handler and the public methods. Marquee and Reset switch the bars between animated and
' block style.
Imports System.ComponentModel
Imports log4net
Imports Microsoft.WindowsAPICodePack

''' <summary>
''' This UserControl displays the status of the installation process.
''' </summary>
Public Class CtlInstall

#Region "Class Variables"


    Private Shared ReadOnly Log As ILog = LogManager.GetLogger(GetType(CtlInstall))
    ''' <summary>
    ''' Shared utilities instance; GetText supplies the localized captions here and again when the
    ''' UpdateLng message arrives.
    ''' </summary>
    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance 'global class for general variables and functions

    ''' <summary>
    ''' WithEvents binds _eGlobalEvent_EventMsg to this writer's EventMsg; Register is called once,
    ''' in the Load handler.
    ''' </summary>
    Private WithEvents _eGlobalEvent As New ClsMsgWriter

    ''' <summary>
    ''' Packets finished so far and packets planned; both feed the selection label and the
    ''' packet-based percentage on the install path.
    ''' </summary>
    Private _currentNumber As Integer
    Private _totalNumber As Integer
    ''' <summary>
    ''' Summed size of all selected packets and bytes downloaded across them; Progress turns their
    ''' ratio into the total bar value.
    ''' </summary>
    Private _totalBytesOfAllSelected As Long
    Private _currentBytesOfAllSelected As Long
    ''' <summary>
    ''' Byte count last reported for the current packet, kept so Progress adds only the bytes that
    ''' are new since the previous call.
    ''' </summary>
    Private _previousCurrentBytes As Long

#End Region

#Region "EventsAndCallbacks"

    'GUI callback functions (thread workaround)
    Public Delegate Sub EventMsgFinishCallback(sender As Object, e As EventArgsMessage)
    Public Delegate Sub EProgressCallback(nValue As Integer)

    ''' <summary>
    ''' Sets the localized captions and clears the title, size and selection labels when the control
    ''' loads.
    ''' </summary>
    Private Sub InstallCtl_Load(sender As Object, e As EventArgs) Handles Me.Load
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        _eGlobalEvent.Register()

        LabelProgress.Text = _utilities.GetText("LabelProgress")
        LabelCurrentDownload.Text = _utilities.GetText("LabelCurrentDownload")
        LabelTotalDownload.Text = _utilities.GetText("LabelTotalDownload")

        LabelTitel.Text = ""
        LabelSize.Text = "0 KB"
        LabelSelection.Text = ""
    End Sub


    ''' <summary>
    ''' Dispatches global messages by their Key string; any key not tested below is ignored.
    ''' </summary>
    Private Sub _eGlobalEvent_EventMsg(sender As Object, e As EventArgsMessage) Handles _eGlobalEvent.EventMsg
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "Key: " & e.Key, Nothing)

        ' Messages can arrive on a non-UI thread; Invoke re-enters this same handler on the
        ' control's thread and waits for it, and the early exit keeps the body from running a
        ' second time.
        If InvokeRequired Then
            Dim d As New EventMsgFinishCallback(AddressOf _eGlobalEvent_EventMsg)
            Invoke(d, New Object() {Me, e})
            Exit Sub
        End If


        'begin switch e.key
        If (e.Key = "UpdateLng") Then
            LabelProgress.Text = _utilities.GetText("LabelProgress")
            LabelCurrentDownload.Text = _utilities.GetText("LabelCurrentDownload")
            LabelTotalDownload.Text = _utilities.GetText("LabelTotalDownload")
            UpdateNumberText()

        ElseIf (e.Key = "IncrementCurrentPacketNumber") Then
            ' Download path: a new packet starts, so the current bar drops to zero while the total
            ' bar keeps its byte-based value.
            _currentNumber += 1
            UpdateNumberText()
            ProgressBarCurrent.Value = 0

        ElseIf (e.Key = "IncrementCurrentInstallPacketNumber") Then
            _currentNumber += 1
            UpdateNumberText()
            'When no Setups to Install or Update
            If _totalNumber = 0 Then
                ProgressBarCurrent.Value = 0
                ProgressBarTotal.Value = 0
            Else
                ' The install path counts packets instead of bytes: 3 of 4 gives Round(0.75 * 100)
                ' = 75 on both bars, and Min caps the value at 100 if more increments arrive than
                ' were planned.
                ProgressBarCurrent.Value = Math.Min(100, Convert.ToInt32(Math.Round(_currentNumber / (1.0 * _totalNumber) * 100.0, 0)))
                ProgressBarTotal.Value = Math.Min(100, Convert.ToInt32(Math.Round(_currentNumber / (1.0 * _totalNumber) * 100.0, 0)))
                'progressbar sth int - cast value to int
            End If
            UpdateTaskbarStatus(Taskbar.TaskbarProgressBarState.Normal, ProgressBarTotal.Value)

        ElseIf (e.Key = "ResetPacketNumber") Then
            ' Only the packet counter is zeroed; the byte totals keep their values until
            ' SetTotalNumberAndSize is called again.
            _currentNumber = 0
            UpdateNumberText()
            ProgressBarCurrent.Value = 0
            ProgressBarTotal.Value = 0
            UpdateTaskbarStatus(Taskbar.TaskbarProgressBarState.NoProgress, 0)

        ElseIf (e.Key = "ResetInstallControl") Then
            ' Reset clears the title, so the localized message has to be set after it.
            Reset()
            'Throw only InternetError msg and look for Strings
            LabelTitel.Text = _utilities.GetText("noInternetConnection")

        ElseIf (e.Key = "PleaseCheckInternetConnection") Then
            Reset()
            LabelTitel.Text = _utilities.GetText("checkInternetConnection")

        ElseIf (e.Key = "Set100Percent") Then
            ' Forces both bars and the taskbar to full, regardless of the counted bytes or
            ' packets.
            ProgressBarCurrent.Value = 100
            ProgressBarTotal.Value = 100
            UpdateTaskbarStatus(Taskbar.TaskbarProgressBarState.Normal, 100)
        End If

    End Sub

#End Region

#Region "CtlFunctions"

    'To handle the Windows taskbar
    Private Sub UpdateTaskbarStatus(state As Taskbar.TaskbarProgressBarState, percent As Integer)
        ' Does nothing where taskbar progress is not supported. Only the Normal state sets a
        ' value; NoProgress and Indeterminate ignore percent.
        If (Taskbar.TaskbarManager.IsPlatformSupported) Then

            If (state = Taskbar.TaskbarProgressBarState.Normal) Then
                Taskbar.TaskbarManager.Instance.SetProgressValue(percent, 100)
            End If

            Taskbar.TaskbarManager.Instance.SetProgressState(state)
        End If
    End Sub

    ''' <summary>
    ''' Sets the total number of all packets to be installed and the total size of them.
    ''' </summary>
    ''' <param name="newTotalNumber">new total number</param>
    ''' <param name="newTotalSize">new total size</param>
    Public Sub SetTotalNumberAndSize(newTotalNumber As Integer, newTotalSize As Long)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        ' Starts a new run: the packet counter and summed bytes restart at zero against the new
        ' totals.
        _currentNumber = 0
        _totalNumber = newTotalNumber
        _currentBytesOfAllSelected = 0
        _totalBytesOfAllSelected = newTotalSize

        UpdateNumberText()
    End Sub

    ''' <summary>
    ''' Updates the numbers on the user interface.
    ''' </summary>
    Public Sub UpdateNumberText()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        LabelSelection.Text = _currentNumber.ToString() & " " & _utilities.GetText("LabelSelection") & " " & _totalNumber.ToString()
    End Sub


    ''' <summary>
    ''' Sets the size of the current packet. Might need to be replaced later.
    ''' </summary>
    ''' <param name="newSize">new size</param>
    Public Sub SetSize(newSize As String)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        LabelSize.Text = newSize
    End Sub

    ''' <summary>
    ''' Updates the two progress bars. Typically called during an active download connection.
    ''' </summary>
    ''' <param name="currentBytes">current bytes downloaded from current packet</param>
    ''' <param name="totalBytes">total byte of current packet</param>
    Public Sub Progress(currentBytes As Long, totalBytes As Long)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        'case: download failed, partially each progress bar should be removed
        Dim nProgressBarCurrent As Integer

        ' A negative byte count with a zero packet size marks a failed download. The bytes already
        ' counted are taken back out of the running total, floored at zero, and currentBytes
        ' becomes 0 so the baseline below is cleared as well.
        If ((currentBytes < 0) And (totalBytes = 0)) Then
            _currentBytesOfAllSelected += currentBytes
            If (_currentBytesOfAllSelected < 0) Then
                _currentBytesOfAllSelected = 0
            End If
            currentBytes = 0
        End If

        'case 1: progress added
        ' update _currentBytesOfAllSelected
        ' one new progress added: currentBytes= previousCurrentBytes + new progress
        'case 2: second download started - progress 0 %
        'check if new packet greater as last one
        If (currentBytes > _previousCurrentBytes) Then
            ' Only growth is counted. With a baseline of 300, a report of 700 adds 400 to the
            ' running total and moves the baseline to 700; a report at or below the baseline adds
            ' nothing.
            _currentBytesOfAllSelected += (currentBytes - _previousCurrentBytes)
            _previousCurrentBytes = currentBytes
        End If
        'means that no package is downloaded
        If (currentBytes = 0) Then
            ' A zero report resets the baseline, so the next packet's bytes count from zero.
            _previousCurrentBytes = 0
        End If

        If (totalBytes = 0) Then
            nProgressBarCurrent = 0
        Else
            ' Percent of the current packet: 250 of 1000 bytes gives Round(25.0) = 25; a zero size
            ' leaves the bar at 0.
            nProgressBarCurrent = Convert.ToInt16(Math.Round((100 * currentBytes) / (1.0 * totalBytes), 0))
        End If
        ProgressBarCurrent.Value = nProgressBarCurrent

        'when downloading update and install at once
        'current_nr >0 but totalsize (install packets) =0 because not yet known

        If (_totalBytesOfAllSelected = 0) Then
            ' A zero total size skips the division and leaves the total bar empty; otherwise 700
            ' of 2000 summed bytes gives 35, capped at 100.
            ProgressBarTotal.Value = 0
        Else
            ProgressBarTotal.Value = Math.Min(100, Convert.ToInt16(Math.Round((100 * _currentBytesOfAllSelected) / (1.0 * _totalBytesOfAllSelected), 0)))
        End If


        If (nProgressBarCurrent = 100) Then
            ' Clears the title once the current packet reaches full.
            LabelTitel.Text = ""
        End If

        UpdateTaskbarStatus(Taskbar.TaskbarProgressBarState.Normal, ProgressBarTotal.Value)

        ' Refresh repaints the control at once rather than waiting for the next paint message.
        Refresh()
    End Sub

    ''' <summary>
    ''' Activates the blue Marquee animation in both progress bars.
    ''' </summary>
    Public Sub Marquee()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        ' Marquee style ignores Value; Reset switches back to Blocks style and zeroes the bars.
        ProgressBarCurrent.MarqueeAnimationSpeed = 100
        ProgressBarCurrent.Style = ProgressBarStyle.Marquee
        ProgressBarTotal.MarqueeAnimationSpeed = 100
        ProgressBarTotal.Style = ProgressBarStyle.Marquee

        ' The Indeterminate state makes UpdateTaskbarStatus skip the value, so the 100 has no
        ' effect.
        UpdateTaskbarStatus(Taskbar.TaskbarProgressBarState.Indeterminate, 100)
    End Sub

    ''' <summary>
    ''' Resets the status of the user control.
    ''' </summary>
    Public Sub Reset()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        'progressbar restart
        ProgressBarCurrent.MarqueeAnimationSpeed = 20
        ' Restoring Blocks style undoes Marquee; the packet counters and byte totals are left
        ' untouched.
        ProgressBarCurrent.Style = ProgressBarStyle.Blocks
        ProgressBarCurrent.Value = 0

        ProgressBarTotal.MarqueeAnimationSpeed = 20
        ProgressBarTotal.Style = ProgressBarStyle.Blocks
        ProgressBarTotal.Value = 0

        LabelTitel.Text = ""
        UpdateTaskbarStatus(Taskbar.TaskbarProgressBarState.NoProgress, 0)
    End Sub

    ''' <summary>
    ''' Sets the text of  the titel label.
    ''' </summary>
    ''' <param name="sText">new text</param>
    Public Sub ProgressInfo(sText As String)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' Same as SetInfoText, but also writes the text to the debug log.
        Log.Debug("ProgessInfo: " & sText)
        LabelTitel.Text = sText
        Refresh()
    End Sub

    ''' <summary>
    ''' Sets the text of the titel label.
    ''' </summary>
    ''' <param name="sText">new text</param>
    Public Sub SetInfoText(sText As String)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        LabelTitel.Text = sText
        Refresh()
    End Sub

#End Region

End Class
