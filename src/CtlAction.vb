' Presents a row of toolbar buttons and turns each click into the ButtonClick event carrying a
' fixed uppercase key for the host. Two message streams arrive from the _eGlobalEvent writer:
' EventMsg reloads localized captions and tooltips, and ActionMsg enables or disables the install,
' download, cancel and scan buttons. Load registers the writer and sets the starting button
' states, and Dispose in the designer part unregisters it. Hovering a button gives it keyboard
' focus, and leaving it sends a "SectionContainerFocus" message back through the same writer.
Imports log4net

Public Class CtlAction

    Private Shared ReadOnly Log As ILog = LogManager.GetLogger(GetType(CtlAction))

#Region ":: Deklarationsteil"
    ''' <summary>
    ''' Taken from TsmUtilitiesInstance rather than created here, so text lookups and the connection
    ''' and local-mode flags come from that object.
    ''' </summary>
    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance
    ''' <summary>
    ''' The host receives one of HELP, RELEASENOTES, SCAN, DOWNLOAD, INSTAL, FOLDER, CANCEL or END
    ''' and must compare against these exact strings, including the spelling INSTAL.
    ''' </summary>
    Public Event ButtonClick(sender As Object, e As EventArgsString)

    ''' <summary>
    ''' Declared WithEvents so the EventMsg and ActionMsg handlers below are bound; messages are
    ''' acted on only after Load has called Register.
    ''' </summary>
    Private WithEvents _eGlobalEvent As New ClsMsgWriter
    ''' <summary>
    ''' One ToolTip serves every button, and SetToolTip replaces the earlier text for that button,
    ''' so calling it again after a language change is enough.
    ''' </summary>
    Private Property MyToolTip As New ToolTip
#End Region

#Region ":: Eventbehandlung Globals"
    ''' <summary>
    ''' Only the "UpdateLng" key is acted on; any other key is traced and ignored.
    ''' </summary>
    Private Sub _eGlobalEvent_EventMsg(sender As Object, e As EventArgsMessage) Handles _eGlobalEvent.EventMsg
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "Key: " & e.Key, Nothing)
        If e.Key = "UpdateLng" Then

            ' Load sets only tooltips, so captions keep the designer's German text until the first
            ' "UpdateLng" message arrives.
            ButtonHelp.Text = _utilities.GetText("ButHlp")
            ButtonReleaseNotes.Text = _utilities.GetText("ButtonReleaseNotes")
            ButtonDownload.Text = _utilities.GetText("ButDl")
            ButtonInstallation.Text = _utilities.GetText("ButInst")
            ButtonCancel.Text = _utilities.GetText("ButCan")
            ButtonOpenFolder.Text = _utilities.GetText("ButFold")
            ButtonEnd.Text = _utilities.GetText("ButEnd")
            ButtonScan.Text = _utilities.GetText("ButtonScan")

            ' Resource keys mix the "TT" and "ToolTipp" suffixes; a new or renamed key must match
            ' the resource spelling exactly.
            MyToolTip.SetToolTip(ButtonHelp, _utilities.GetText("ButHlpTT"))
            MyToolTip.SetToolTip(ButtonReleaseNotes, _utilities.GetText("ButtonReleaseNotesToolTipp"))
            MyToolTip.SetToolTip(ButtonDownload, _utilities.GetText("ButDlTT"))
            MyToolTip.SetToolTip(ButtonInstallation, _utilities.GetText("ButInstTT"))
            MyToolTip.SetToolTip(ButtonCancel, _utilities.GetText("ButCanTT"))
            MyToolTip.SetToolTip(ButtonOpenFolder, _utilities.GetText("ButFoldTT"))
            MyToolTip.SetToolTip(ButtonEnd, _utilities.GetText("ButEndTT"))
            MyToolTip.SetToolTip(ButtonScan, _utilities.GetText("ButtonScanToolTipp"))
        End If
    End Sub

    ''' <summary>
    ''' Each key targets one button, and each check also tests the current state, so a repeated
    ''' message changes nothing. All eight checks run on every message, but one key can match at
    ''' most one of them.
    ''' </summary>
    Private Sub _eGlobalEvent_ActionMsg(sender As Object, e As EventArgsMessage) Handles _eGlobalEvent.ActionMsg
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        If Not ButtonInstallation.Enabled And e.Key = "ButInst.Enable" Then
            ButtonInstallation.Enabled = True
        End If

        ' Download is enabled only when online, or when offline in local mode. For example,
        ' NoInternetConnection True and TsmIsRunningInLocalMode False leave it disabled even on
        ' "ButDl.Enable".
        If (Not ButtonDownload.Enabled And e.Key = "ButDl.Enable") And
           (_utilities.NoInternetConnection = False Or
           (_utilities.NoInternetConnection = True And _utilities.TsmIsRunningInLocalMode = True)) Then
            ButtonDownload.Enabled = True
        End If

        If Not ButtonCancel.Enabled And e.Key = "ButCan.Enable" Then
            ButtonCancel.Enabled = True
        End If

        If Not ButtonScan.Enabled And e.Key = "ButtonScan.Enable" Then
            ButtonScan.Enabled = True
        End If

        ' Disable keys are checked after the enable keys, but because a key matches only one
        ' check, the order does not change the outcome.
        If ButtonInstallation.Enabled And e.Key = "ButInst.Disable" Then
            ButtonInstallation.Enabled = False
        End If

        If ButtonDownload.Enabled And e.Key = "ButDl.Disable" Then
            ButtonDownload.Enabled = False
        End If

        If ButtonCancel.Enabled And e.Key = "ButCan.Disable" Then
            ButtonCancel.Enabled = False
        End If

        If ButtonScan.Enabled And e.Key = "ButtonScan.Disable" Then
            ButtonScan.Enabled = False
        End If
    End Sub
#End Region

#Region "EventHandlers"
    ''' <summary>
    ''' Install, download and cancel start disabled until an ActionMsg enables them. Scan keeps its
    ''' designer state, and no code in this file changes help, release notes, open archive or exit.
    ''' </summary>
    Private Sub AktionCtl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        _eGlobalEvent.Register()

        ButtonInstallation.Enabled = False
        ButtonDownload.Enabled = False
        ButtonCancel.Enabled = False

        MyToolTip.SetToolTip(ButtonHelp, _utilities.GetText("ButHlpTT"))
        MyToolTip.SetToolTip(ButtonReleaseNotes, _utilities.GetText("ButtonReleaseNotesToolTipp"))
        MyToolTip.SetToolTip(ButtonScan, _utilities.GetText("ButtonScanToolTipp"))
        MyToolTip.SetToolTip(ButtonDownload, _utilities.GetText("ButDlTT"))
        MyToolTip.SetToolTip(ButtonInstallation, _utilities.GetText("ButInstTT"))
        MyToolTip.SetToolTip(ButtonCancel, _utilities.GetText("ButCanTT"))
        MyToolTip.SetToolTip(ButtonOpenFolder, _utilities.GetText("ButFoldTT"))
        MyToolTip.SetToolTip(ButtonEnd, _utilities.GetText("ButEndTT"))
    End Sub

    Private Sub ButtonHelp_Click(sender As Object, e As EventArgs) Handles ButtonHelp.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        RaiseEvent ButtonClick(Me, New EventArgsString("HELP"))
    End Sub

    ''' <summary>
    ''' Hovering moves keyboard focus to the button; the matching MouseLeave hands focus away again
    ''' by message instead of calling another control directly.
    ''' </summary>
    Private Sub ButtonHelp_MouseEnter(sender As Object, e As EventArgs) Handles ButtonHelp.MouseEnter
        ButtonHelp.Focus()
    End Sub

    Private Sub ButtonHelp_MouseLeave(sender As Object, e As EventArgs) Handles ButtonHelp.MouseLeave
        ' Only the first two arguments carry data; the last two are sent empty, as in every
        ' MouseLeave handler here.
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub ButtonReleaseNotes_Click(sender As Object, e As EventArgs) Handles ButtonReleaseNotes.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        RaiseEvent ButtonClick(Me, New EventArgsString("RELEASENOTES"))
    End Sub

    Private Sub ButtonReleaseNotes_MouseEnter(sender As Object, e As EventArgs) Handles ButtonReleaseNotes.MouseEnter
        ButtonReleaseNotes.Focus()
    End Sub

    Private Sub ButtonReleaseNotes_MouseLeave(sender As Object, e As EventArgs) Handles ButtonReleaseNotes.MouseLeave
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub ButtonScan_Click(sender As Object, e As EventArgs) Handles ButtonScan.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        RaiseEvent ButtonClick(Me, New EventArgsString("SCAN"))
    End Sub

    Private Sub ButtonScan_MouseEnter(sender As Object, e As EventArgs) Handles ButtonScan.MouseEnter
        ButtonScan.Focus()
    End Sub

    Private Sub ButtonScan_MouseLeave(sender As Object, e As EventArgs) Handles ButtonScan.MouseLeave
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub ButtonDownload_Click(sender As Object, e As EventArgs) Handles ButtonDownload.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' The button disables itself before raising, so a second click cannot fire DOWNLOAD again.
        ' RaiseEvent runs the host's handlers synchronously, so Cancel is enabled only after they
        ' return.
        ButtonDownload.Enabled = False
        RaiseEvent ButtonClick(Me, New EventArgsString("DOWNLOAD"))
        ButtonCancel.Enabled = True
    End Sub

    Private Sub ButtonDownload_MouseEnter(sender As Object, e As EventArgs) Handles ButtonDownload.MouseEnter
        ButtonDownload.Focus()
    End Sub

    Private Sub ButtonDownload_MouseLeave(sender As Object, e As EventArgs) Handles ButtonDownload.MouseLeave
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub ButtonInstallation_Click(sender As Object, e As EventArgs) Handles ButtonInstallation.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' Unlike the download handler, all state changes happen before raising, so host handlers
        ' already see Cancel enabled and both download and install disabled.
        ButtonDownload.Enabled = False
        ButtonInstallation.Enabled = False
        ButtonCancel.Enabled = True
        RaiseEvent ButtonClick(Me, New EventArgsString("INSTAL"))
    End Sub

    Private Sub ButtonInstallation_MouseEnter(sender As Object, e As EventArgs) Handles ButtonInstallation.MouseEnter
        ButtonInstallation.Focus()
    End Sub

    Private Sub ButtonInstallation_MouseLeave(sender As Object, e As EventArgs) Handles ButtonInstallation.MouseLeave
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub ButtonOpenFolder_Click(sender As Object, e As EventArgs) Handles ButtonOpenFolder.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        RaiseEvent ButtonClick(Me, New EventArgsString("FOLDER"))
    End Sub

    Private Sub ButtonOpenFolder_MouseEnter(sender As Object, e As EventArgs) Handles ButtonOpenFolder.MouseEnter
        ButtonOpenFolder.Focus()
    End Sub

    Private Sub ButtonOpenFolder_MouseLeave(sender As Object, e As EventArgs) Handles ButtonOpenFolder.MouseLeave
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' Cancel changes no button here. Download, install or cancel return to their former states
        ' only when the host sends the matching ActionMsg keys.
        RaiseEvent ButtonClick(Me, New EventArgsString("CANCEL"))
    End Sub

    Private Sub ButtonCancel_MouseEnter(sender As Object, e As EventArgs) Handles ButtonCancel.MouseEnter
        ButtonCancel.Focus()
    End Sub

    Private Sub ButtonCancel_MouseLeave(sender As Object, e As EventArgs) Handles ButtonCancel.MouseLeave
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub ButtonEnd_Click(sender As Object, e As EventArgs) Handles ButtonEnd.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' Only the END key is raised; closing the application is left to the host's handler.
        RaiseEvent ButtonClick(Me, New EventArgsString("END"))
    End Sub

    Private Sub ButtonEnd_MouseEnter(sender As Object, e As EventArgs) Handles ButtonEnd.MouseEnter
        ButtonEnd.Focus()
    End Sub

    Private Sub ButtonEnd_MouseLeave(sender As Object, e As EventArgs) Handles ButtonEnd.MouseLeave
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub
#End Region
End Class
