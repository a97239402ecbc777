' Shows and drives one package row. Init reads the package's description file, looks up the
' installed copy through ClsVersionChecker, and fills _myElement with the local and online
' versions, the size and the paths. SetIcon then derives the state and picks the status icon, the
' two version boxes, the tooltips and whether the checkbox can be used. Clicking the status icon
' opens a folder or sends SingleDownload, SingleInstallation or DeInstall through the shared
' ClsMsgWriter, and checkbox changes are broadcast under the package Filename and saved after a
' short timer. Incoming messages under that Filename sync the checkbox or refresh the icon, while
' ShowComponent and CloseComponent resize the row and tell MyContainer to re-expand. Most members
' read _myElement, so Init must run before them.
#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.WindowsAPICodePack.Shell.PropertySystem
#End Region

Partial Public Class CtlComponent
    ''' <summary>
    ''' One logger shared by every row; nearly every member logs "+++" at Verbose level on entry,
    ''' and state details at Trace level.
    ''' </summary>
    Private Shared ReadOnly Log As log4net.ILog = log4net.LogManager.GetLogger(GetType(CtlComponent))

    ''' <summary>
    ''' Process-wide helper object that supplies the DPI factor, the language id Lcid, translated
    ''' texts, paths, the running download, install and uninstall flags, and the shared jobs XML
    ''' document that CreateJobsFile appends to.
    ''' </summary>
    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance
    ''' <summary>
    ''' Declared WithEvents so that _eGlobalEvent_EventMsg receives every broadcast; it is
    ''' registered in the Load handler and unregistered in Dispose only when disposing is True.
    ''' </summary>
    Private WithEvents _eGlobalEvent As ClsMsgWriter = New ClsMsgWriter
    ''' <summary>
    ''' Raised while an incoming message sets the checkbox, so SelectCheckbox_CheckedChanged does
    ''' not broadcast the same selection back and start an endless echo between rows.
    ''' </summary>
    Private _bchkBoxSelectNoEvent As Boolean = False
    ''' <summary>
    ''' True while only the title row is shown. It starts closed; ShowComponent and CloseComponent
    ''' flip it, and Resize, the version history size handler and the HotKey message only act on it
    ''' in one state.
    ''' </summary>
    Private _componentIsClosed As Boolean = True

    ''' <summary>
    ''' Description file passed to Init; its values fill the titles, texts, sizes and install
    ''' attributes.
    ''' </summary>
    Private _versionFile As ClsIniFileWork
    ''' <summary>
    ''' Name of the description-file section that holds the current release (Date, Version, Size,
    ''' File, Run, Batch, WebFileName), read from Main/Version in Init.
    ''' </summary>
    Private _msVersion As String
    ''' <summary>
    ''' Package state for this row. Init replaces it with the checker's result when an installed
    ''' product is found, so values set on the old object before the search are lost and have to be
    ''' set again afterwards.
    ''' </summary>
    Private _myElement As RegElement
    ''' <summary>
    ''' Title texts for language id 7 and language id 9; every language id other than 7 uses the 9
    ''' variant in Title and UpdateLanguage.
    ''' </summary>
    Private _sTitle7, _sTitle9 As String
    ''' <summary>
    ''' Info texts built in Init from the numbered info lines, one line per entry, each ending with
    ''' a newline.
    ''' </summary>
    Private _sInfo7, _sInfo9 As String
    ''' <summary>
    ''' Tooltips for the name label; Init falls back to the matching info text when the description
    ''' file has none.
    ''' </summary>
    Private _sToolTip7, _sToolTip9 As String
    ''' <summary>
    ''' Tooltip for the status symbol only, kept apart from the designer tooltips and disposed
    ''' explicitly in Dispose.
    ''' </summary>
    Private ReadOnly _sPictureToolTip As New ToolTip

    ''' <summary>
    ''' Base pixel heights, rescaled once in the constructor. ReadOnly fields can still be assigned
    ''' there, which is why they can hold scaled values. Convert.ToInt32 rounds half to even: with a
    ''' factor of 1.5 the 30 becomes 45, the 15 gives 22.5 and becomes 22, the 20 becomes 30 and the
    ''' 45 gives 67.5 and becomes 68.
    ''' </summary>
    Private ReadOnly _closedComponentHeight As Integer = 30
    Private ReadOnly _openedComponentAdditionalHeight As Integer = 15
    Private ReadOnly _additionalHeightForVersionHistory As Integer = 20
    Private ReadOnly _versionHistoryTopPositionOffset As Integer = 45
    ''' <summary>
    ''' Last seen InformationLabel height; InformationLabel_Resize compares against it, so the row
    ''' is only resized when the wrapped text really changes height.
    ''' </summary>
    Private _bufferedLabelInfoHeight As Integer = 0
    ''' <summary>
    ''' Set at the end of a successful Init. Until then, label resizes caused by filling in texts do
    ''' not resize the row or the section.
    ''' </summary>
    Private _initIsFinished As Boolean = False

    ''' <summary>
    ''' Text id for the installed-version box tooltip, chosen in SetIcon and resolved through
    ''' GetText in both SetIcon and UpdateLanguage, so a language switch translates it again.
    ''' </summary>
    Private _tooltipLocalTextId As String = ""
    ''' <summary>
    ''' Text id for the online-version box tooltip, handled the same way as the local one.
    ''' </summary>
    Private _tooltipOnlineTextId As String = ""

    ''' <summary>
    ''' Counts the hover-tracked child controls the pointer is inside: each MouseEnter adds one and
    ''' each MouseLeave takes one away. UpdateComponentBackground highlights the row only when the
    ''' count is exactly 1, so 0 or 2 both leave it transparent.
    ''' </summary>
    Private _mouseInControlCounter As Integer = 0

    ' Draw/Rotate Options
    ' The resource itself, not a copy: libgdiplus gives a copied Bitmap no resolution, and
    ' RotateBitmap hands the resolution on to SetResolution.
    Private ReadOnly _image As Image = My.Resources.Spinner
    ''' <summary>
    ''' Spinner rotation in degrees; it steps by 4 and wraps, so it runs 0, 4, and so on up to 356,
    ''' then back to 0.
    ''' </summary>
    Private _angle As Integer
    ''' <summary>
    ''' InitializeComponent must run first, because the last step reads the designer height of
    ''' InformationLabel as the resize baseline.
    ''' </summary>
    Public Sub New()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        InitializeComponent()

        _closedComponentHeight = Convert.ToInt32(_closedComponentHeight * _utilities.DpiScalingFactor)
        _openedComponentAdditionalHeight = Convert.ToInt32(_openedComponentAdditionalHeight * _utilities.DpiScalingFactor)
        _additionalHeightForVersionHistory = Convert.ToInt32(_additionalHeightForVersionHistory * _utilities.DpiScalingFactor)
        _versionHistoryTopPositionOffset = Convert.ToInt32(_versionHistoryTopPositionOffset * _utilities.DpiScalingFactor)
        _bufferedLabelInfoHeight = InformationLabel.Height
    End Sub

    ''' <summary>
    ''' Handles every broadcast. A message keyed with this package's Filename carries either
    ''' "UpdateIcon" or a Boolean text such as "True" or "False", which is what
    ''' SelectCheckbox_CheckedChanged sends; any other text makes Convert.ToBoolean throw. Because
    ''' _myElement is read first, a message that arrives before Init throws a
    ''' NullReferenceException.
    ''' </summary>
    Private Sub _eGlobalEvent_EventMsg(ByVal sender As Object, ByVal e As EventArgsMessage) Handles _eGlobalEvent.EventMsg
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "Key: " + e.Key, Nothing)

        If e.Key = _myElement.Filename Then
            If e.StringValue1 = "UpdateIcon" Then
                SetIcon()
            Else
                ' The flag stops the programmatic change from being broadcast again; it is cleared
                ' right after, so later user clicks still send.
                _bchkBoxSelectNoEvent = True
                SelectCheckbox.Checked = Convert.ToBoolean(e.StringValue1)
                _bchkBoxSelectNoEvent = False
            End If
            ' Repaints at once so the new icon or check state is visible before the remaining
            ' queued messages are handled.
            Me.Refresh()
        ElseIf e.Key = "UpdateLng" Then
            UpdateLanguage()
        End If

        ' Checked separately from the keys above. It only applies the version-history setting
        ' while the row is closed; an open row keeps its current history visibility.
        If e.Key = "HotKey" Then
            If _componentIsClosed Then
                CtlVersionHistory.Visible = _utilities.ShowVersionHistory
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registration happens on Load rather than in the constructor, so a row starts receiving
    ''' messages only once it is loaded; Dispose undoes it.
    ''' </summary>
    Private Sub CtlComponent_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        _eGlobalEvent.Register()
    End Sub

    ''' <summary>
    ''' While the row is open, caps the info label width so its text wraps; a MaximumSize height of
    ''' 0 leaves the height unlimited, so the label grows downward. For example, a left panel 422
    ''' wide at factor 1 gives 422 - (10 + 20) = 392; the panel width is already scaled, so only the
    ''' margins are scaled here. The label keeps its X, is moved to a scaled 45 Y and stretched to
    ''' the panel width.
    ''' </summary>
    Private Sub CtlComponent_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize

        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "+++", Nothing)
        If Not _componentIsClosed Then
            Dim iWidthLabelInfo = Convert.ToInt32(TableLayoutPanel_Left.Width - (10 + 20) * _utilities.DpiScalingFactor)

            InformationLabel.MaximumSize = New Size(iWidthLabelInfo, 0)
            Dim iLocationX As Integer = InformationLabel.Location.X
            Dim iLocationY As Integer = Convert.ToInt32(45 * _utilities.DpiScalingFactor)
            InformationLabel.Location = New Point(iLocationX, iLocationY)
            InformationLabel.Size = New Size(TableLayoutPanel_Left.Width, InformationLabel.Height)
        End If

        ' Keeps the row as wide as its parent. Setting Width raises Resize again, but the second
        ' pass finds the widths equal and stops.
        If Not IsNothing(Me.Parent) Then
            If Me.Width <> Me.Parent.Width Then
                Me.Width = Me.Parent.Width
            End If
        End If
    End Sub

    ''' <summary>
    ''' The left panel only sends the focus message; it does not join the hover count, so entering
    ''' it alone never highlights the row.
    ''' </summary>
    Private Sub TableLayoutPanel_Left_MouseEnter(sender As Object, e As EventArgs) Handles TableLayoutPanel_Left.MouseEnter
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    ''' <summary>
    ''' Hover-tracked enter: count up, refresh the highlight, and ask the surrounding section to
    ''' take focus.
    ''' </summary>
    Private Sub TableLayoutPanel_Right_MouseEnter(sender As Object, e As EventArgs) Handles TableLayoutPanel_Right.MouseEnter
        _mouseInControlCounter += 1
        UpdateComponentBackground()
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    ''' <summary>
    ''' Every tracked leave mirrors its enter, so the count returns to where it was once the pointer
    ''' is out.
    ''' </summary>
    Private Sub TableLayoutPanel_Right_MouseLeave(sender As Object, e As EventArgs) Handles TableLayoutPanel_Right.MouseLeave
        _mouseInControlCounter -= 1
        UpdateComponentBackground()
    End Sub

    Private Sub TableLayoutPanelActualVersion_MouseEnter(sender As Object, e As EventArgs) Handles TableLayoutPanelActualVersion.MouseEnter
        _mouseInControlCounter += 1
        UpdateComponentBackground()
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub TableLayoutPanelActualVersion_MouseLeave(sender As Object, e As EventArgs) Handles TableLayoutPanelActualVersion.MouseLeave
        _mouseInControlCounter -= 1
        UpdateComponentBackground()
    End Sub

    Private Sub TableLayoutPanelInstalledVersion_MouseEnter(sender As Object, e As EventArgs) Handles TableLayoutPanelInstalledVersion.MouseEnter
        _mouseInControlCounter += 1
        UpdateComponentBackground()
    End Sub

    Private Sub TableLayoutPanelInstalledVersion_MouseLeave(sender As Object, e As EventArgs) Handles TableLayoutPanelInstalledVersion.MouseLeave
        _mouseInControlCounter -= 1
        UpdateComponentBackground()
    End Sub

    ''' <summary>
    ''' The info symbol and the name label both lead to ShowPackageInfos.
    ''' </summary>
    Private Sub InfoSymbol_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles InfoSymbol.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ShowPackageInfos()
    End Sub

    Private Sub InfoSymbol_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) _
        Handles InfoSymbol.MouseEnter

        InfoSymbol.Cursor = Cursors.Hand
        ' Hovering moves keyboard focus to the symbol; leaving sends the focus back to the
        ' section.
        InfoSymbol.Focus()
    End Sub

    Private Sub InfoSymbol_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) _
        Handles InfoSymbol.MouseLeave
        InfoSymbol.Cursor = Cursors.Default
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub ComponentNameLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ComponentNameLabel.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ShowPackageInfos()
    End Sub

    Private Sub ComponentNameLabel_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ComponentNameLabel.MouseEnter

        ComponentNameLabel.Cursor = Cursors.Hand
        _mouseInControlCounter += 1
        UpdateComponentBackground()
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub ComponentNameLabel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ComponentNameLabel.MouseLeave
        ComponentNameLabel.Cursor = Cursors.Default
        _mouseInControlCounter -= 1
        UpdateComponentBackground()
    End Sub

    ''' <summary>
    ''' Acts only after Init, for a non-zero height that differs from the stored one. It recomputes
    ''' the row height and, if the section is open, lets the section re-lay out its rows. The mixed
    ''' And/AndAlso evaluates both sides of the outer And, which here only reads properties.
    ''' </summary>
    Private Sub InformationLabel_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles InformationLabel.Resize
        If (_initIsFinished AndAlso Not (InformationLabel.Height = 0)) And (Not (_bufferedLabelInfoHeight = InformationLabel.Height)) Then
            _bufferedLabelInfoHeight = InformationLabel.Height

            If Not IsNothing(MyContainer) Then
                ResetComponentHeight()

                If Not MyContainer.IsSectionClosed Then
                    MyContainer.SectionExpand()
                End If
            End If
        End If
    End Sub

    Private Sub CtlVersionHistory_MouseEnter(sender As Object, e As EventArgs) Handles CtlVersionHistory.MouseEnter
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    ''' <summary>
    ''' When the version history changes size in an open row, ResetComponentHeight computes the
    ''' row height again.
    ''' </summary>
    Private Sub CtlVersionHistory_Size_Changed() Handles CtlVersionHistory.Size_Changed
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        If Not _componentIsClosed Then
            ResetComponentHeight()
            If Not IsNothing(MyContainer) Then
                MyContainer.SectionExpand()
            End If
        End If
    End Sub
    Private Sub PictureBoxStatusLocalVersion_MouseEnter(sender As Object, e As EventArgs) Handles PictureBoxStatusLocalVersion.MouseEnter
        _mouseInControlCounter += 1
        UpdateComponentBackground()
    End Sub

    Private Sub PictureBoxStatusLocalVersion_MouseLeave(sender As Object, e As EventArgs) Handles PictureBoxStatusLocalVersion.MouseLeave
        _mouseInControlCounter -= 1
        UpdateComponentBackground()
    End Sub

    Private Sub LabelInstalledVersion_MouseEnter(sender As Object, e As EventArgs) Handles labelInstalledVersion.MouseEnter
        _mouseInControlCounter += 1
        UpdateComponentBackground()
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub LabelInstalledVersion_MouseLeave(sender As Object, e As EventArgs) Handles labelInstalledVersion.MouseLeave
        _mouseInControlCounter -= 1
        UpdateComponentBackground()

    End Sub

    Private Sub PictureBoxStatusOnlineVersion_MouseEnter(sender As Object, e As EventArgs) Handles PictureBoxStatusOnlineVersion.MouseEnter
        _mouseInControlCounter += 1
        UpdateComponentBackground()
    End Sub

    Private Sub PictureBoxStatusOnlineVersion_MouseLeave(sender As Object, e As EventArgs) Handles PictureBoxStatusOnlineVersion.MouseLeave
        _mouseInControlCounter -= 1
        UpdateComponentBackground()
    End Sub

    Private Sub LabelActualVersion_MouseEnter(sender As Object, e As EventArgs) Handles labelActualVersion.MouseEnter
        _mouseInControlCounter += 1
        UpdateComponentBackground()
    End Sub

    Private Sub LabelActualVersion_MouseLeave(sender As Object, e As EventArgs) Handles labelActualVersion.MouseLeave
        _mouseInControlCounter -= 1
        UpdateComponentBackground()
    End Sub

    Private Sub ComponentSize_MouseEnter(sender As Object, e As EventArgs) Handles ComponentSize.MouseEnter
        _mouseInControlCounter += 1
        UpdateComponentBackground()
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub ComponentSize_MouseLeave(sender As Object, e As EventArgs) Handles ComponentSize.MouseLeave
        _mouseInControlCounter -= 1
        UpdateComponentBackground()
    End Sub

    ''' <summary>
    ''' A user change is broadcast under the package Filename so other views of the package follow
    ''' it, then stored in the settings. Convert.ToInt32(True) is 1, so a checked box is saved as -1
    ''' and an unchecked one as 0. The timer delays the UpdateComp and UpdateSize broadcasts and the
    ''' settings save.
    ''' </summary>
    Private Sub SelectCheckbox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles SelectCheckbox.CheckedChanged
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' Programmatic changes from _eGlobalEvent_EventMsg stop here, before anything is sent or
        ' saved.
        If _bchkBoxSelectNoEvent Then Exit Sub
        _eGlobalEvent.Send("Event", _myElement.Filename, SelectCheckbox.Checked.ToString, "")

        _utilities.MySettings.ItemIntData(_myElement.Filename) = -1 * Convert.ToInt32(SelectCheckbox.Checked)

        ' Several changes within the 50 ms interval collapse into a single tick, because the tick
        ' handler disables the timer again.
        TimerUpdateComponent.Enabled = True
    End Sub
    Private Sub SelectCheckbox_MouseEnter(sender As Object, e As EventArgs) Handles SelectCheckbox.MouseEnter
        _mouseInControlCounter += 1
        UpdateComponentBackground()
        SelectCheckbox.Focus()
    End Sub

    Private Sub SelectCheckbox_MouseLeave(sender As Object, e As EventArgs) Handles SelectCheckbox.MouseLeave
        _mouseInControlCounter -= 1
        UpdateComponentBackground()
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    ''' <summary>
    ''' Branches are tried in order and the first match wins. The priority is: an installed device
    ''' description opens its archive folder, an unzipped package starts a single install, a
    ''' downloaded but still zipped package opens its temp folder, an installed package offers
    ''' uninstall, and a package that is not loaded starts a single download. If no branch matches,
    ''' the click does nothing.
    ''' </summary>
    Private Sub ActualStatusSymbol_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ActualStatusSymbol.Click
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim s As String

        If _myElement.InstallationType = "DeviceDescription" And _myElement.ComponentState = RegElement.InstallationState.Same Then
            ' The archive path is built from the component URL with backslashes, plus Destination
            ' or the file name without its extension, plus the local version. For example
            ' "dev/x/", "" and "pkg.zip" at version 1.2 give "dev\x\pkg\1.2"; every "TSM\" is then
            ' removed before the archive root is put in front.
            s = _myElement.ServerComponentUrl.Replace("/", "\")
            If _myElement.Destination <> "" Then
                s = s & _myElement.Destination
            Else
                s = s & Path.GetFileNameWithoutExtension(_myElement.Filename)
            End If
            s = s & "\" & _myElement.LocalVersion
            System.Diagnostics.Process.Start("explorer", """" & _utilities.GetApplicationArchivePath() & "\" & Replace(Replace(s, "/", "\"), "TSM\", "") & """")

        ElseIf _myElement.ComponentState = RegElement.InstallationState.FileUnzippedButNotInstalled And Not _utilities.InstallationIsRunning Then
            ' Ignored while another installation is running; the element itself is sent so the
            ' receiver can install it.
            _eGlobalEvent.Send(ClsMsgWriter.MessageArg.EventType, "SingleInstallation", _myElement)

        ElseIf _myElement.ComponentState = RegElement.InstallationState.FileDownloadedButNotUnZipped Then
            ' Opens the download temp folder: URL with backslashes, then the online version, then
            ' the file name without extension, under ApplicationDataPath\DWLTmp.
            s = _myElement.ServerComponentUrl.Replace("/", "\")
            s = s & _myElement.OnlineVersion
            s = s & "\" & Path.GetFileNameWithoutExtension(_myElement.Filename)
            System.Diagnostics.Process.Start("explorer", """" & _utilities.ApplicationDataPath & "\DWLTmp\" & s & """")

        ElseIf (_myElement.InstallationType <> "DeviceDescription" And _myElement.ComponentState < RegElement.InstallationState.FileNotLoaded) _
            Or (_myElement.ComponentState = RegElement.InstallationState.FileNotLoaded And _myElement.LocalVersion = _myElement.OnlineVersion) Then

            ' The uninstall branch covers non-device packages whose state compares below
            ' FileNotLoaded, and packages not loaded whose local and online versions match. The user
            ' is warned while an uninstall is running; otherwise the removal is only sent after the
            ' user answers Yes.
            If _utilities.DeinstallationIsRunning Then
                MessageBoxEx.Show(MainWindow, _utilities.GetText("DeinstallationIsRunning"), MessageBoxIcon.Asterisk)
            Else
                If MessageBoxEx.Show(MainWindow, _utilities.GetText("AskForDeinstallation"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    _eGlobalEvent.Send(ClsMsgWriter.MessageArg.EventType, "DeInstall", _myElement.Key, "")
                End If
            End If

        ElseIf _myElement.ComponentState = RegElement.InstallationState.FileNotLoaded And Not _utilities.DownloadIsRunning Then
            ' A single download is only started while no other download runs; otherwise the click
            ' does nothing.
            _eGlobalEvent.Send(ClsMsgWriter.MessageArg.EventType, "SingleDownload", _myElement)

        End If
    End Sub

    Private Sub ActualStatusSymbol_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ActualStatusSymbol.MouseEnter
        _mouseInControlCounter += 1
        UpdateComponentBackground()
        ActualStatusSymbol.Focus()
    End Sub

    ''' <summary>
    ''' VB gives And precedence over Or, so any Same, Newer, Unzipped or Downloaded state shows the
    ''' hand cursor, as do a device description in Same and a package not loaded with equal
    ''' versions. A package not loaded whose download can start also gets the hand; every other
    ''' state gets the default cursor.
    ''' </summary>
    Private Sub ActualStatusSymbol_MouseHover(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ActualStatusSymbol.MouseHover
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        If _myElement.InstallationType = "DeviceDescription" And _myElement.ComponentState = RegElement.InstallationState.Same _
            Or _myElement.ComponentState = RegElement.InstallationState.FileUnzippedButNotInstalled _
            Or _myElement.ComponentState = RegElement.InstallationState.Same _
            Or _myElement.ComponentState = RegElement.InstallationState.Newer _
            Or _myElement.ComponentState = RegElement.InstallationState.FileNotLoaded And _myElement.LocalVersion = _myElement.OnlineVersion _
            Or _myElement.ComponentState = RegElement.InstallationState.FileDownloadedButNotUnZipped Then
            ActualStatusSymbol.Cursor = Cursors.Hand

        ElseIf _myElement.ComponentState = RegElement.InstallationState.FileNotLoaded And Not _utilities.DownloadIsRunning Then
            ActualStatusSymbol.Cursor = Cursors.Hand

        Else
            ActualStatusSymbol.Cursor = Cursors.Default

        End If
    End Sub

    Private Sub ActualStatusSymbol_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ActualStatusSymbol.MouseLeave
        _mouseInControlCounter -= 1
        UpdateComponentBackground()
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    ' Spin the Spinner Image
    Private Sub TimerSpinner_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerSpinner.Tick

        ' The old image is taken before the new one is assigned and disposed only afterwards, so
        ' the picture box never shows a disposed bitmap.
        Dim toDispose As Image = ActualStatusSymbol.Image
        _angle += 4
        _angle = _angle Mod 360
        ' Always rotates the untouched _image by the absolute angle, rather than rotating the
        ' last frame again.
        ActualStatusSymbol.Image = RotateBitmap(_image, _angle)
        If Not IsNothing(toDispose) Then toDispose.Dispose()
    End Sub

    ''' <summary>
    ''' Disables itself first, so each arming from the checkbox runs exactly once. It then tells
    ''' listeners to update components and sizes, and writes the settings as XML.
    ''' </summary>
    Private Sub TimerUpdateComponent_Tick(ByVal sender As Object, ByVal e As EventArgs) _
        Handles TimerUpdateComponent.Tick
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        TimerUpdateComponent.Enabled = False
        _eGlobalEvent.Send("Event", "UpdateComp", "", "")
        _eGlobalEvent.Send("Event", "UpdateSize", "", "")
        _utilities.MySettings.XmlSerialize(_utilities.MyWizXml)
    End Sub

    ''' <summary>
    ''' Section that hosts this row; it may be Nothing, so every use is checked first, and Dispose
    ''' clears it.
    ''' </summary>
    Public Property MyContainer As CtlSection

    ''' <summary>
    ''' Returns ("", 0) when the box is unchecked; otherwise it returns the package file name and
    ''' its size in bytes.
    ''' </summary>
    Public ReadOnly Property NameAndSizeIfSelected As Tuple(Of String, Long)
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            Dim result As Tuple(Of String, Long) = New Tuple(Of String, Long)("", 0)
            If SelectCheckbox.Checked Then
                result = Tuple.Create(Of String, Long)(_myElement.Filename, _myElement.FileSizeInByte)
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' True for every state except Same, so a Newer install still counts as checkable even though
    ''' SetIcon disables its box.
    ''' </summary>
    Public ReadOnly Property CheckableComp As Boolean
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            Log.Logger.Log(Nothing, log4net.Core.Level.Trace, ComponentNameLabel.Text & "->GET:" & _myElement.ComponentState, Nothing)

            Return Not (_myElement.ComponentState = RegElement.InstallationState.Same)
        End Get
    End Property

    ''' <summary>
    ''' Mirrors the checkbox Enabled state, which SetIcon turns off for Same and Newer and
    ''' EnableCheckBox can set directly.
    ''' </summary>
    Public ReadOnly Property ActiveComp As Boolean
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            Log.Debug(ComponentNameLabel.Text & "->GET:" & _myElement.ComponentState)

            Return SelectCheckbox.Enabled
        End Get
    End Property

    Public ReadOnly Property GetCompState As RegElement.InstallationState
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            Log.Logger.Log(Nothing, log4net.Core.Level.Trace, ComponentNameLabel.Text & "->GET:" & _myElement.ComponentState, Nothing)

            Return _myElement.ComponentState
        End Get
    End Property

    ''' <summary>
    ''' A package with Priority 1 always reads as selected, whatever the box shows. The setter does
    ''' nothing while the box is disabled; when enabled and the value changes, CheckedChanged
    ''' broadcasts and saves the choice just like a click.
    ''' </summary>
    Public Property SelectComp As Boolean
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            Log.Logger.Log(Nothing, log4net.Core.Level.Trace, ComponentNameLabel.Text & "->GET:" & SelectCheckbox.Checked, Nothing)

            Dim result As Boolean = SelectCheckbox.Checked

            If _myElement.Priority = 1 Then
                result = True
            End If

            Return result
        End Get
        Set(ByVal value As Boolean)
            If SelectCheckbox.Enabled Then
                Log.Debug(ComponentNameLabel.Text & "->SET:" & value)
                Log.Logger.Log(Nothing, log4net.Core.Level.Trace, ComponentNameLabel.Text & "->SET:" & value, Nothing)

                SelectCheckbox.Checked = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Direct switch on the checkbox; a later SetIcon for Same or Newer turns it off again.
    ''' </summary>
    Public Property EnableCheckBox As Boolean
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            Return SelectCheckbox.Enabled
        End Get
        Set(ByVal value As Boolean)
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

            SelectCheckbox.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' The setter only swaps the field. Since the field is WithEvents, its handlers move to the new
    ''' object, but nothing adds the new control to Controls or removes the old one.
    ''' </summary>
    Public Property VersionHistoryControl As CtlVersionHist
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            Return CtlVersionHistory
        End Get
        Set(value As CtlVersionHist)
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            CtlVersionHistory = value
        End Set
    End Property

    ''' <summary>
    ''' Language id 7 returns the 7 title; every other id returns the 9 title.
    ''' </summary>
    Public ReadOnly Property Title() As String
        Get
            If _utilities.Lcid = 7 Then
                Return _sTitle7
            Else
                Return _sTitle9
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reapplies every language-dependent text. The name label falls back to the 9 texts for any
    ''' unknown id, the two box tooltips are translated again from their stored ids, and SetIcon
    ''' refreshes the status tooltip and icons.
    ''' </summary>
    Private Sub UpdateLanguage()

        Select Case _utilities.Lcid
            Case 7
                ComponentNameLabel.Text = _sTitle7
                ToolTipComponent.SetToolTip(ComponentNameLabel, _sToolTip7)

            Case 9
                ComponentNameLabel.Text = _sTitle9
                ToolTipComponent.SetToolTip(ComponentNameLabel, _sToolTip9)

            Case Else
                ComponentNameLabel.Text = _sTitle9
                ToolTipComponent.SetToolTip(ComponentNameLabel, _sToolTip9)

        End Select
        If _utilities.Lcid = 7 Then
            NewImageSymbol.Image = My.Resources.NewSymbol_7
        Else
            NewImageSymbol.Image = My.Resources.NewSymbol_9
        End If
        ToolTipLocalVersion.SetToolTip(PictureBoxStatusLocalVersion, _utilities.GetText(_tooltipLocalTextId))
        ToolTipOnlineVersion.SetToolTip(PictureBoxStatusOnlineVersion, _utilities.GetText(_tooltipOnlineTextId))
        SetInfoTextLanguage()
        SetIcon()

    End Sub

    ''' <summary>
    ''' Closed rows use the fixed height. Open rows add the info label and spacing, plus the history
    ''' and its extra spacing when it is shown. At factor 1 with a 21-pixel label and a 142-pixel
    ''' history this gives 30 + 21 + 15 + 142 + 20 = 228, or 66 without history, and the history is
    ''' placed at 21 + 45 = 66.
    ''' </summary>
    Private Sub ResetComponentHeight()

        If _componentIsClosed Then
            Me.Height = _closedComponentHeight
        Else
            If _utilities.ShowVersionHistory Then
                Me.Height = _closedComponentHeight + InformationLabel.Height + _openedComponentAdditionalHeight + CtlVersionHistory.Height + _additionalHeightForVersionHistory
            Else
                Me.Height = _closedComponentHeight + InformationLabel.Height + _openedComponentAdditionalHeight
            End If
            CtlVersionHistory.Top = InformationLabel.Height + _versionHistoryTopPositionOffset
        End If
    End Sub

    ''' <summary>
    ''' Has no effect on a row that is already closed. Application.DoEvents processes pending window
    ''' messages after the shrink and before the section is told to recompute its layout.
    ''' </summary>
    Public Sub CloseComponent()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        If Not _componentIsClosed Then
            _componentIsClosed = True
            Me.Height = _closedComponentHeight
            Application.DoEvents()

            If Not IsNothing(MyContainer) Then
                MyContainer.SectionExpand()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Has no effect on a row that is already open; it computes the open height and then lets the
    ''' section re-lay out.
    ''' </summary>
    Public Sub ShowComponent()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        If _componentIsClosed Then
            _componentIsClosed = False

            ResetComponentHeight()
            If Not IsNothing(MyContainer) Then
                MyContainer.SectionExpand()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the row from the description file and the installed-product lookup. It returns False
    ''' for a Priority 1 package whose state is Same or Newer; in that case icons, texts, the
    ''' version history and _initIsFinished are all skipped. Every other package returns True after
    ''' full setup.
    ''' </summary>
    Public Function Init(ByVal givenVersionFile As ClsIniFileWork, ByVal componentPath As String) As Boolean

        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        Dim returnValue As Boolean = True
        Dim state As RegElement.InstallationState
        Dim executingAssemblyName As AssemblyName = Assembly.GetExecutingAssembly().GetName()

        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        _versionFile = givenVersionFile
        _sTitle7 = givenVersionFile.ReadValue("Main", "title_7")
        _sTitle9 = givenVersionFile.ReadValue("Main", "title_9")
        ' The label uses the key "title_" plus Lcid, so an id other than 7 or 9 reads a key of its
        ' own rather than the 9 fallback that Title uses.
        ComponentNameLabel.Text = givenVersionFile.ReadValue("Main", "title_" & _utilities.Lcid)
        _msVersion = givenVersionFile.ReadValue("Main", "Version")

        Dim elements As List(Of RegElement)
        Dim sSearch As String
        Dim bundleUpgradeKey As String
        Dim upgradeKey As String
        Dim appId As String
        Dim ApplicationType As String
        Dim sVersionField As String
        Dim sInfo7 As String
        Dim sInfo9 As String
        Dim checker As New ClsVersionChecker

        _myElement = New RegElement

        ' The lookup method is chosen in this order, first match wins: the search string "Me", a
        ' device description with no search string or codes, a bundle upgrade code, an upgrade
        ' code, an AppId, and finally a plain search string. With none of these, no installed copy
        ' is looked up.
        sSearch = _versionFile.GetSetupSearchString("install")
        bundleUpgradeKey = givenVersionFile.ReadValue("install", "BundleUpgradeCode")
        upgradeKey = givenVersionFile.ReadValue("install", "UpgradeCode")
        appId = givenVersionFile.ReadValue("install", "AppId")
        ApplicationType = givenVersionFile.ReadValue("install", "Type")
        sVersionField = givenVersionFile.ReadValue("install", "VersionField")

        ' Get Version for Version Check from Components File
        _myElement.FileDate = Convert.ToInt32(_utilities.ConvertDateFormFileToLong(givenVersionFile.ReadValue(_msVersion, "Date")))
        _myElement.OnlineVersion = givenVersionFile.ReadValue(_msVersion, "Version")
        Dim sizeText As String = givenVersionFile.ReadValue(_msVersion, "Size")
        ' A comma means megabytes with a decimal comma: "1,5" becomes 1.5 * 1024 * 1024 = 1572864
        ' bytes. Any other text is taken as whole bytes through CLng, which throws on empty or
        ' non-numeric text.
        If sizeText.Contains(",") Then
            _myElement.FileSizeInByte = CLng(Convert.ToDouble(sizeText.Replace(",", "."), CultureInfo.InvariantCulture) * 1024 * 1024)
        Else
            _myElement.FileSizeInByte = CLng(sizeText)
        End If


        labelInstalledVersion.Text = ""

        ' The program's own entry shows the FileDate of this assembly's AssemblyDateAttribute as
        ' its installed version, without any product lookup.
        If sSearch = "Me" Then
            Dim attr As AssemblyDateAttribute = CType(Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly(), GetType(AssemblyDateAttribute)), AssemblyDateAttribute)
            labelInstalledVersion.Text = attr.FileDate

        ElseIf sSearch = "" And bundleUpgradeKey = "" And upgradeKey = "" And ApplicationType = "DeviceDescription" Then
            Dim testpath As String = givenVersionFile.ReadValue("install", "Destination")
            If testpath.StartsWith("\") Then
                testpath = testpath.Remove(0, 1)
            End If
            ' The trailing separator of componentPath is dropped and the destination, without its
            ' leading backslash, is appended. For example "dev/x/" with "\fw" gives "dev/x\fw".
            sSearch = componentPath.Substring(0, componentPath.Length - 1) & "\" & testpath

            elements = checker.IfProductIsInstalled(
                                                "",
                                                sSearch,
                                                ClsVersionChecker.EAppType.DeviceDescription,
                                                sVersionField,
                                                _myElement.GetNoOfVersionPoints())

            ' Only the first match is used; it carries the local version and installation date
            ' shown in the label and its tooltip.
            If elements.Count > 0 Then
                _myElement = elements(0)
                ToolTipLocalInstallDate.SetToolTip(labelInstalledVersion, _utilities.ConvertDateFormLongToString(_myElement.InstallationDate))
                ' Shows the "new" badge when the installation date is recent.
                IsComponentNew(_myElement.InstallationDate)

                labelInstalledVersion.Text = _myElement.LocalVersion
            End If

        ElseIf bundleUpgradeKey <> "" Then
            elements = checker.IfProductIsInstalled(
                bundleUpgradeKey,
                sSearch,
                ClsVersionChecker.EAppType.ApplicationByBundleUpgradeCode,
                sVersionField,
                _myElement.GetNoOfVersionPoints())

            If elements.Count > 0 Then
                _myElement = elements(0)
                ToolTipLocalInstallDate.SetToolTip(labelInstalledVersion, _utilities.ConvertDateFormLongToString(_myElement.InstallationDate))
                IsComponentNew(_myElement.InstallationDate)

                labelInstalledVersion.Text = _myElement.LocalVersion
            End If

        ElseIf upgradeKey <> "" Then
            ' The upgrade code is passed through ConvertUuid before the lookup; the bundle code
            ' above is used as written.
            elements = checker.IfProductIsInstalled(
                _utilities.ConvertUuid(upgradeKey),
                sSearch,
                ClsVersionChecker.EAppType.ApplicationByUpgradeCode,
                sVersionField,
                _myElement.GetNoOfVersionPoints())

            If elements.Count > 0 Then
                _myElement = elements(0)
                ToolTipLocalInstallDate.SetToolTip(labelInstalledVersion, _utilities.ConvertDateFormLongToString(_myElement.InstallationDate))
                IsComponentNew(_myElement.InstallationDate)

                labelInstalledVersion.Text = _myElement.LocalVersion
            End If

        ElseIf appId <> "" Then
            elements = checker.IfProductIsInstalled(
                appId,
                sSearch,
                ClsVersionChecker.EAppType.ApplicationById,
                sVersionField,
                _myElement.GetNoOfVersionPoints())

            If elements.Count > 0 Then
                _myElement = elements(0)
                ToolTipLocalInstallDate.SetToolTip(labelInstalledVersion, _utilities.ConvertDateFormLongToString(_myElement.InstallationDate))
                IsComponentNew(_myElement.InstallationDate)

                labelInstalledVersion.Text = _myElement.LocalVersion
            End If

        ElseIf sSearch <> "" Then
            elements = checker.IfProductIsInstalled(
                "",
                sSearch,
                ClsVersionChecker.EAppType.ApplicationBySearch,
                sVersionField,
                _myElement.GetNoOfVersionPoints())

            If elements.Count > 0 Then
                _myElement = elements(0)
                ToolTipLocalInstallDate.SetToolTip(labelInstalledVersion, _utilities.ConvertDateFormLongToString(_myElement.InstallationDate))
                IsComponentNew(_myElement.InstallationDate)

                labelInstalledVersion.Text = _myElement.LocalVersion
            End If
        End If

        ' Set needed Attributes for Installation from Components File
        _myElement.Priority = CLng(givenVersionFile.ReadValue("Main", "Prio", "0"))
        _myElement.InstallationType = ApplicationType
        _myElement.ServerBaseUrl = _utilities.UrlOfControlTxt
        _myElement.ServerComponentUrl = componentPath

        _myElement.Filename = givenVersionFile.ReadValue(_msVersion, "File")
        _myElement.SetupName = givenVersionFile.ReadValue(_msVersion, "Run")
        _myElement.Batch = givenVersionFile.ReadValue(_msVersion, "Batch", "")

        _myElement.FileDate = Convert.ToInt32(_utilities.ConvertDateFormFileToLong(givenVersionFile.ReadValue(_msVersion, "Date")))
        _myElement.OnlineVersion = givenVersionFile.ReadValue(_msVersion, "Version")
        If sizeText.Contains(",") Then
            _myElement.FileSizeInByte = CLng(Convert.ToDouble(sizeText.Replace(",", "."), CultureInfo.InvariantCulture) * 1024 * 1024)
        Else
            _myElement.FileSizeInByte = CLng(sizeText)
        End If
        _myElement.PostDowloadMessage7 = givenVersionFile.ReadValue(_msVersion, "PostDowloadMessage_7")
        _myElement.PostDowloadMessage9 = givenVersionFile.ReadValue(_msVersion, "PostDowloadMessage_9")
        ' A leading backslash is removed so that the paths built in ActualStatusSymbol_Click do
        ' not get a doubled separator.
        _myElement.Destination = givenVersionFile.ReadValue("install", "Destination")
        If _myElement.Destination.StartsWith("\") Then
            _myElement.Destination = _myElement.Destination.Remove(0, 1)
        End If

        ToolTipOnlineDate.SetToolTip(labelActualVersion, _utilities.ConvertDateFormLongToString(_myElement.FileDate))
        labelActualVersion.Text = _myElement.OnlineVersion
        ComponentSize.Text = _utilities.FormatFileSize(_myElement.FileSizeInByte)

        'Prio1 Components
        If _myElement.Priority = 1 Then

            ' For Priority 1 the local version is this assembly's version, so the state compares
            ' the running program against the online release.
            _myElement.LocalVersion = executingAssemblyName.Version.ToString()
            Dim CurrentDir As String = ""

            'Prio1 component dir from server structure to local one
            Try
                ' The last character of the path is dropped, so componentPath is expected to end
                ' with a separator. Failures while clearing the folder are only logged as
                ' warnings, and Init goes on.
                CurrentDir = _utilities.ApplicationDataPath & "\DWLTmp\" & componentPath
                CurrentDir = CurrentDir.Substring(0, CurrentDir.Length - 1)

                If Directory.Exists(CurrentDir) Then
                    _utilities.KillTsm(CurrentDir & "\" & "*.*")
                End If
            Catch ex As Exception
                Log.Warn(ex.ToString)
                Log.Warn("At: " & CurrentDir)
            End Try
        End If

        ' SetState returns the computed state; it drives the return value and the temp cleanup
        ' below.
        state = _myElement.SetState()

        If state = RegElement.InstallationState.Same And _myElement.Priority = 1 Then
            returnValue = False

        ElseIf state = RegElement.InstallationState.Newer And _myElement.Priority = 1 Then
            returnValue = False
        Else
            If (_myElement.ComponentState = RegElement.InstallationState.FileUnzippedButNotInstalled) And (ApplicationType = "DeviceDescription") Then
                ' A device description that is already unzipped is moved into place here. When the
                ' move reports success, the row treats it as installed at the online version.
                If MainWindow.MoveDownloadedComponent(_myElement) Then
                    _myElement.ComponentState = RegElement.InstallationState.Same
                    _myElement.LocalVersion = _myElement.OnlineVersion
                    labelInstalledVersion.Text = _myElement.LocalVersion
                End If
            End If

            ' SetIcon calls SetState again, so the state set just above is what decides the icons.
            SetIcon()

            'Clean DWLTmp after Download for newer and same components
            If state = RegElement.InstallationState.Same Or
            state = RegElement.InstallationState.Newer Then
                ' Mid is 1-based, and length minus 4 drops a four-character extension such as
                ' ".zip", so "pkg.zip" becomes "pkg". A Filename shorter than four characters
                ' makes Mid throw.
                Dim buildPath As String = _myElement.ServerComponentUrl.Replace("/", "\") & _myElement.OnlineVersion &
                    "\" & Mid(_myElement.Filename, 1, _myElement.Filename.Length - 4)
                If Directory.Exists(_utilities.ApplicationDataPath & "\DWLTmp\" & buildPath) Then
                    _utilities.DeleteDirectory(_utilities.ApplicationDataPath & "\DWLTmp\" & buildPath)
                End If

                buildPath = _myElement.ServerComponentUrl.Replace("/", "\") & _myElement.OnlineVersion & "\"
                If Directory.Exists(_utilities.ApplicationDataPath & "\DWLTmp\" & buildPath) Then
                    ' The version folder is removed only when no subfolders remain; files alone in
                    ' it do not prevent the deletion.
                    If Directory.GetDirectories(_utilities.ApplicationDataPath & "\DWLTmp\" & buildPath).Length = 0 Then
                        _utilities.DeleteDirectory(_utilities.ApplicationDataPath & "\DWLTmp\" & buildPath)
                    End If
                End If
            End If

            'Additional Actions for Prio1 Components
            If _myElement.Priority = 1 And state = RegElement.InstallationState.FileNotLoaded Then
                ' Announces that a Priority 1 package still has to be downloaded.
                _eGlobalEvent.Send("Event", "PrioCompFound", "", "")
            End If

            CtlVersionHistory.SetIni(givenVersionFile.Path)

            'Get Info texts from IniFile
            For i As Integer = 1 To 100
                sInfo7 = givenVersionFile.ReadValue("Main", "info" & i & "_7")
                sInfo7 = ConvertIndentationPlaceholder(sInfo7)
                sInfo9 = givenVersionFile.ReadValue("Main", "info" & i & "_9")
                sInfo9 = ConvertIndentationPlaceholder(sInfo9)

                If givenVersionFile.ReadValue("Main", "info" & i & "_" & _utilities.Lcid) = "" Then
                    Exit For
                End If

                _sInfo7 = _sInfo7 & sInfo7 & Environment.NewLine
                _sInfo9 = _sInfo9 & sInfo9 & Environment.NewLine
            Next i

            'Is a reboot requested from .exe?
            _myElement.RestartBlockArgument = givenVersionFile.ReadValue("Install", "RebootBlockArgument", "")
            ' A non-empty reboot argument adds the translated reboot notice as a last line in both
            ' languages.
            If _myElement.RestartBlockArgument.Length > 0 Then
                _sInfo7 = _sInfo7 & _utilities.GetText("LabelReboot", 7) & Environment.NewLine
                _sInfo9 = _sInfo9 & _utilities.GetText("LabelReboot", 9) & Environment.NewLine
            End If


            'Texts for Tooltop only... 
            _sToolTip7 = givenVersionFile.ReadValue("Main", "ToolTip_7")

            If _utilities.Lcid = 7 Then
                NewImageSymbol.Image = My.Resources.NewSymbol_7
            Else
                NewImageSymbol.Image = My.Resources.NewSymbol_9
            End If
            ' An empty tooltip falls back to the full info text.
            If _sToolTip7 = "" Then _sToolTip7 = _sInfo7

            _sToolTip9 = givenVersionFile.ReadValue("Main", "ToolTip_9")
            If _sToolTip9 = "" Then _sToolTip9 = _sInfo9

            SetInfoTextLanguage()

            ' Every row starts closed after Init, whatever state it had before.
            _componentIsClosed = True

            'reset components width
            TableLayoutPanel_Right.ColumnStyles.Item(0) = New System.Windows.Forms.ColumnStyle(SizeType.Percent, 100)
            TableLayoutPanel_Right.ColumnStyles.Item(1) = New System.Windows.Forms.ColumnStyle(SizeType.Absolute, 90)
            TableLayoutPanel_Right.ColumnStyles.Item(2) = New System.Windows.Forms.ColumnStyle(SizeType.Absolute, 90)
            TableLayoutPanel_Right.ColumnStyles.Item(3) = New System.Windows.Forms.ColumnStyle(SizeType.Absolute, 73)
            TableLayoutPanel_Right.ColumnStyles.Item(4) = New System.Windows.Forms.ColumnStyle(SizeType.Absolute, 68)
            TableLayoutPanel_Right.ColumnStyles.Item(5) = New System.Windows.Forms.ColumnStyle(SizeType.Absolute, 82)
            ' Only in one-job-per-component mode. The component path loses its trailing "/" so it
            ' can serve as the destination path of both copy steps.
            If _utilities.GenerateJobFileState = TsmUtilities.GenerateJobFileEnum.OneJobPerComponent Then

                Dim componentP As String = componentPath
                If componentP.EndsWith("/") Then componentP = componentP.Remove(componentP.Length - 1, 1)
                'CopyWeb
                Dim author As String = "[author]"
                Dim authorEmail As String = "[authorEmail]"
                Dim recipientEmail As String = "[recipientEmail]"

                ' The package file name serves as both the description and the web source, and the
                ' WebFileName value serves as the cover. An empty WebFileName therefore leaves out
                ' the CopyWeb step; the package and the description file are copied to the
                ' component path.
                CreateJobsFile(author, authorEmail,
                               _myElement.Filename, _myElement.Filename, givenVersionFile.ReadValue(_msVersion, "WebFileName"), "COPY",
                               _myElement.Filename, componentP, Path.GetFileName(givenVersionFile.Path), componentP, recipientEmail)

            End If

            ' From here on, InformationLabel resizes can resize the row.
            _initIsFinished = True
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Shows the "new" badge for installs within the last 48 hours. Because the current time of day
    ''' is attached to the installation date, the difference is a whole number of days times 24: one
    ''' day ago gives 24, two days give 48 and both show the badge, while three days give 72 and do
    ''' not.
    ''' </summary>
    Private Sub IsComponentNew(ByVal installationDate As Long)

        Dim provider As CultureInfo = CultureInfo.InvariantCulture
        Dim installationDateString As String = _utilities.ConvertDateFormLongToString(installationDate) + " " + DateTime.Now.ToString("HH:mm:ss")

        Try
            ' Parsing only succeeds when ConvertDateFormLongToString returns dd.MM.yyyy text; any
            ' failure is swallowed and the badge stays hidden. This method never hides a badge
            ' that is already shown.
            Dim installationDateValue As DateTime = DateTime.ParseExact(installationDateString, "dd.MM.yyyy HH:mm:ss", provider)
            If DateTime.Now.Subtract(installationDateValue).TotalHours <= 48 Then
                NewImageSymbol.Visible = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new bitmap of the same size with the source rotated about its center; corners that
    ''' swing outside are clipped. The caller owns the result and has to dispose it, as
    ''' TimerSpinner_Tick does.
    ''' </summary>
    Private Function RotateBitmap(ByVal sourceImage As Image, ByVal angle As Single) As Bitmap
        If sourceImage Is Nothing Then Throw New ArgumentException("image")

        Dim rotatedBitmap As New Bitmap(sourceImage.Width, sourceImage.Height)
        rotatedBitmap.SetResolution(sourceImage.HorizontalResolution, sourceImage.VerticalResolution)
        ' VB "/" divides as Double, so an odd width keeps the half pixel: a width of 21 gives a
        ' center at 10.5.
        Dim center As New PointF(Convert.ToSingle(sourceImage.Width / 2), Convert.ToSingle(sourceImage.Height / 2))
        Using g As Graphics = Graphics.FromImage(rotatedBitmap)
            g.TranslateTransform(center.X, center.Y)
            g.RotateTransform(angle)
            g.TranslateTransform(-center.X, -center.Y)
            g.DrawImage(sourceImage, New PointF(0, 0))
        End Using

        Return rotatedBitmap
    End Function

    ''' <summary>
    ''' Appends one Job to the shared jobs document held by the utilities object. The first call
    ''' creates the Jobs root with the author and email attributes, and later calls reuse that root
    ''' and ignore their own author values. Each Job gets a desc, an optional CopyWeb, two CopySoft
    ''' steps and a Message with one Recipient.
    ''' </summary>
    Public Sub CreateJobsFile(author As String, authorEmail As String, description As String, sourceWeb As String, coverWeb As String, actionWeb As String, sourceZip As String, destPathZip As String, sourceTxt As String, destPathTxt As String, recipientEmail As String)

        If Not _utilities.JobsFileWritingStarted Then

            _utilities.JobsFile = New XmlDocument
            _utilities.JobsNode = _utilities.JobsFile.CreateElement("Jobs")

            '' 1) Node does not exist --> create
            _utilities.JobsFile.AppendChild(_utilities.JobsNode)

            '' Set Attribute "author"
            Dim attrib = _utilities.JobsFile.CreateAttribute("author")
            attrib.Value = author
            _utilities.JobsNode.Attributes.Append(attrib)
            attrib = _utilities.JobsFile.CreateAttribute("email")
            attrib.Value = authorEmail
            _utilities.JobsNode.Attributes.Append(attrib)
        End If

        Dim job As XmlNode = _utilities.JobsFile.CreateElement("Job")
        _utilities.JobsNode.AppendChild(job)

        Dim attrib1 = _utilities.JobsFile.CreateAttribute("desc")
        attrib1.Value = description
        job.Attributes.Append(attrib1)

        ' CopyWeb is written only when both the web source and the cover are non-empty; the action
        ' is not checked.
        If (Not sourceWeb = "") And (Not coverWeb = "") Then
            Dim axNode As XmlNode = _utilities.JobsFile.CreateElement("CopyWeb")
            job.AppendChild(axNode)

            Dim attrx1 = _utilities.JobsFile.CreateAttribute("source")
            attrx1.Value = sourceWeb
            axNode.Attributes.Append(attrx1)
            Dim attrx2 = _utilities.JobsFile.CreateAttribute("cover")
            attrx2.Value = coverWeb
            axNode.Attributes.Append(attrx2)
            Dim attrx3 = _utilities.JobsFile.CreateAttribute("action")
            attrx3.Value = actionWeb
            axNode.Attributes.Append(attrx3)

        End If

        Dim axNodeZip As XmlNode = _utilities.JobsFile.CreateElement("CopySoft")
        job.AppendChild(axNodeZip)

        Dim attrz1 = _utilities.JobsFile.CreateAttribute("source")
        attrz1.Value = sourceZip
        axNodeZip.Attributes.Append(attrz1)
        Dim attrz2 = _utilities.JobsFile.CreateAttribute("destPath")
        attrz2.Value = destPathZip
        axNodeZip.Attributes.Append(attrz2)

        Dim axNodeTxt As XmlNode = _utilities.JobsFile.CreateElement("CopySoft")
        job.AppendChild(axNodeTxt)

        Dim attrt1 = _utilities.JobsFile.CreateAttribute("source")
        attrt1.Value = sourceTxt
        axNodeTxt.Attributes.Append(attrt1)
        Dim attrt2 = _utilities.JobsFile.CreateAttribute("destPath")
        attrt2.Value = destPathTxt
        axNodeTxt.Attributes.Append(attrt2)

        Dim axNodeMsg As XmlNode = _utilities.JobsFile.CreateElement("Message")
        job.AppendChild(axNodeMsg)

        Dim axNodeRec As XmlNode = _utilities.JobsFile.CreateElement("Recipient")
        axNodeMsg.AppendChild(axNodeRec)

        Dim attrr1 = _utilities.JobsFile.CreateAttribute("email")
        attrr1.Value = recipientEmail
        axNodeRec.Attributes.Append(attrr1)

        ' Makes sure the job folder exists; the document itself is not saved in this method.
        If Not Directory.Exists(_utilities.ApplicationDataPath & _utilities.JobFilesPath) Then Directory.CreateDirectory(_utilities.ApplicationDataPath & _utilities.JobFilesPath)
        ' Setting the flag after the first job makes every later call skip the root creation and
        ' append to the same Jobs node.
        If Not _utilities.JobsFileWritingStarted Then
            _utilities.JobsFileWritingStarted = True
        End If

    End Sub

    ''' <summary>
    ''' Replaces a leading run of two or more tildes with the same number of spaces, to indent info
    ''' lines: "~~~Item" becomes "   Item". A single "~" or tildes later in the line stay as they
    ''' are.
    ''' </summary>
    Private Function ConvertIndentationPlaceholder(ByVal line As String) As String
        Dim returnValue As String = line

        Dim ma As Match = Regex.Match(line, "^(\~){2,}")
        If (ma.Success) Then
            returnValue = (New String(" "c, ma.Length)) & line.Substring(ma.Length)
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Only language ids 7 and 9 set texts here; for any other id the info label and name tooltip
    ''' keep their previous text.
    ''' </summary>
    Private Sub SetInfoTextLanguage()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        If _utilities.Lcid = 7 Then
            InformationLabel.Text = _sInfo7
            ToolTipComponent.SetToolTip(ComponentNameLabel, _sToolTip7)
        End If
        If _utilities.Lcid = 9 Then
            InformationLabel.Text = _sInfo9
            ToolTipComponent.SetToolTip(ComponentNameLabel, _sToolTip9)
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the state and maps it to the status icon, its tooltip, the two version boxes and
    ''' their tooltip ids. The spinner is stopped first, so only the downloaded-but-zipped state
    ''' animates.
    ''' </summary>
    Public Sub SetIcon()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        _myElement.SetState()

        TimerSpinner.Enabled = False
        Select Case _myElement.ComponentState
            Case RegElement.InstallationState.Same
                ' Setting Checked here raises CheckedChanged when it changes, which broadcasts and
                ' saves the deselection like a user click.
                SelectCheckbox.Enabled = False
                SelectCheckbox.Checked = False
                If _myElement.InstallationType = "DeviceDescription" Then
                    _sPictureToolTip.SetToolTip(ActualStatusSymbol, _utilities.GetText("TT4a"))
                    ActualStatusSymbol.Image = My.Resources.OpenFolder_with_Checkmark_20
                    _tooltipLocalTextId = "TooltipLocalDownloadGreen"
                    _tooltipOnlineTextId = "TooltipOnlineDownloadGreen"
                Else
                    _sPictureToolTip.SetToolTip(ActualStatusSymbol, _utilities.GetText("TT4"))
                    ActualStatusSymbol.Image = My.Resources.Checkmark_20
                    _tooltipLocalTextId = "TooltipLocalSetupGreen"
                    _tooltipOnlineTextId = "ToolTipOnlineSetupGreen"
                End If
                PictureBoxStatusLocalVersion.Image = My.Resources.BoxGreen
                PictureBoxStatusOnlineVersion.Image = My.Resources.BoxGreen

            ' An installed copy newer than the online one gets a green local box, a red online
            ' box, and a disabled, cleared checkbox.
            Case RegElement.InstallationState.Newer
                SelectCheckbox.Enabled = False
                SelectCheckbox.Checked = False
                ActualStatusSymbol.Image = My.Resources.Checkmark_20
                _sPictureToolTip.SetToolTip(ActualStatusSymbol, _utilities.GetText("TT4"))
                PictureBoxStatusLocalVersion.Image = My.Resources.BoxGreen
                PictureBoxStatusOnlineVersion.Image = My.Resources.BoxRed

                If _myElement.InstallationType = "DeviceDescription" Then
                    _tooltipLocalTextId = "TooltipLocalDownloadGreen"
                    _tooltipOnlineTextId = "TooltipOnlineDownloadRed"
                Else
                    _tooltipLocalTextId = "TooltipLocalSetupGreen"
                    _tooltipOnlineTextId = "ToolTipOnlineSetupRed"
                End If
            Case RegElement.InstallationState.FileDownloadedButNotUnZipped
                ' The spinner timer replaces this image on each tick with a rotated copy of
                ' _image.
                ActualStatusSymbol.Image = My.Resources.Spinner

                TimerSpinner.Enabled = True
                _sPictureToolTip.SetToolTip(ActualStatusSymbol, _utilities.GetText("TT2"))
                ' A white local box means nothing is installed yet; red means an older copy is
                ' installed.
                If _myElement.LocalComponentState = RegElement.InstallationState.NotInstalled Then
                    PictureBoxStatusLocalVersion.Image = My.Resources.BoxWhite
                Else
                    PictureBoxStatusLocalVersion.Image = My.Resources.BoxRed
                End If

                PictureBoxStatusOnlineVersion.Image = My.Resources.BoxGreen

                If _myElement.InstallationType = "DeviceDescription" Then
                    If _myElement.LocalComponentState = RegElement.InstallationState.NotInstalled Then
                        _tooltipLocalTextId = "TooltipLocalDownloadWhite"
                    Else
                        _tooltipLocalTextId = "TooltipLocalDownloadRed"
                    End If
                    _tooltipOnlineTextId = "TooltipOnlineDownloadGreen"
                Else
                    If _myElement.LocalComponentState = RegElement.InstallationState.NotInstalled Then
                        _tooltipLocalTextId = "TooltipLocalSetupWhite"
                    Else
                        _tooltipLocalTextId = "TooltipLocalSetupdRed"
                    End If
                    _tooltipOnlineTextId = "ToolTipOnlineSetupGreen"
                End If
            Case RegElement.InstallationState.FileUnzippedButNotInstalled
                ActualStatusSymbol.Image = My.Resources.Installing_Updates_20

                _sPictureToolTip.SetToolTip(ActualStatusSymbol, _utilities.GetText("TT3"))
                If _myElement.LocalComponentState = RegElement.InstallationState.NotInstalled Then
                    PictureBoxStatusLocalVersion.Image = My.Resources.BoxWhite
                Else
                    PictureBoxStatusLocalVersion.Image = My.Resources.BoxRed
                End If

                PictureBoxStatusOnlineVersion.Image = My.Resources.BoxGreen

                If _myElement.InstallationType = "DeviceDescription" Then
                    If _myElement.LocalComponentState = RegElement.InstallationState.NotInstalled Then
                        _tooltipLocalTextId = "TooltipLocalDownloadWhite"
                    Else
                        _tooltipLocalTextId = "TooltipLocalDownloadRed"
                    End If
                    _tooltipOnlineTextId = "TooltipOnlineDownloadGreen"
                Else
                    If _myElement.LocalComponentState = RegElement.InstallationState.NotInstalled Then
                        _tooltipLocalTextId = "TooltipLocalSetupWhite"
                    Else
                        _tooltipLocalTextId = "TooltipLocalSetupRed"
                    End If
                    _tooltipOnlineTextId = "ToolTipOnlineSetupGreen"
                End If
            ' With no local version the local box is white; otherwise an installed but outdated
            ' copy shows red, and the online box is green either way.
            Case RegElement.InstallationState.FileNotLoaded
                ActualStatusSymbol.Image = My.Resources.Download_From_Cloud_20
                _sPictureToolTip.SetToolTip(ActualStatusSymbol, _utilities.GetText("TT1"))
                If _myElement.LocalVersion = "" Then
                    PictureBoxStatusLocalVersion.Image = My.Resources.BoxWhite
                    PictureBoxStatusOnlineVersion.Image = My.Resources.BoxGreen
                    If _myElement.InstallationType = "DeviceDescription" Then
                        _tooltipLocalTextId = "TooltipLocalDownloadWhite"
                        _tooltipOnlineTextId = "TooltipOnlineDownloadGreen"
                    Else
                        _tooltipLocalTextId = "TooltipLocalSetupWhite"
                        _tooltipOnlineTextId = "ToolTipOnlineSetupGreen"
                    End If
                Else
                    PictureBoxStatusLocalVersion.Image = My.Resources.BoxRed
                    PictureBoxStatusOnlineVersion.Image = My.Resources.BoxGreen
                    If _myElement.InstallationType = "DeviceDescription" Then
                        _tooltipLocalTextId = "TooltipLocalDownloadRed"
                        _tooltipOnlineTextId = "TooltipOnlineDownloadGreen"
                    Else
                        _tooltipLocalTextId = "TooltipLocalSetupred"
                        _tooltipOnlineTextId = "ToolTipOnlineSetupGreen"
                    End If
                End If
            ' CheckError, NotInstalled and Older change nothing, so the icons and tooltip ids from
            ' the last call remain.
            Case RegElement.InstallationState.CheckError

            Case RegElement.InstallationState.NotInstalled

            Case RegElement.InstallationState.Older

        End Select
        ' Applied after the Select, so the box tooltips always follow the ids as they stand now,
        ' including ids kept from a previous call.
        ToolTipLocalVersion.SetToolTip(PictureBoxStatusLocalVersion, _utilities.GetText(_tooltipLocalTextId))
        ToolTipOnlineVersion.SetToolTip(PictureBoxStatusOnlineVersion, _utilities.GetText(_tooltipOnlineTextId))

    End Sub

    ''' <summary>
    ''' Size in bytes of a checked package, else 0. Single holds integers exactly only up to
    ''' 16777216, so larger sizes may be rounded.
    ''' </summary>
    Public Function GetMemSize() As Single
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim fileSize As Single = 0.0F

        If SelectCheckbox.Checked Then
            fileSize = Convert.ToSingle(_myElement.FileSizeInByte)
        End If
        Return fileSize
    End Function

    ''' <summary>
    ''' Gives callers the element that Init and SetIcon work on.
    ''' </summary>
    Public Function GetComp() As RegElement
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Return _myElement
    End Function

    ''' <summary>
    ''' Highlights the name label and the right panel in light gray only when the hover count is
    ''' exactly 1; any other count makes both transparent.
    ''' </summary>
    Public Sub UpdateComponentBackground()
        If _mouseInControlCounter = 1 Then
            ComponentNameLabel.BackColor = Color.FromArgb(235, 235, 235)
            TableLayoutPanel_Right.BackColor = Color.FromArgb(235, 235, 235)
        Else
            ComponentNameLabel.BackColor = Color.Transparent
            TableLayoutPanel_Right.BackColor = Color.Transparent
        End If
    End Sub

    Private Sub CtlVersionHistory_Size_Changed(sender As Object, e As EventArgs) Handles CtlVersionHistory.Size_Changed

    End Sub

    ''' <summary>
    ''' Opens the row to show the info text, and the version history when it is switched on, or
    ''' closes an open row.
    ''' </summary>
    Public Sub ShowPackageInfos()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        If _componentIsClosed Then
            CtlVersionHistory.Visible = _utilities.ShowVersionHistory
            ShowComponent()
        Else
            CloseComponent()
        End If
    End Sub

    ''' <summary>
    ''' Restores the selection stored in the settings under the package file name: a negative
    ''' value is selected, 0 is not, and nothing stored leaves the box as it is. The row takes the
    ''' height of its closed or open state.
    ''' </summary>
    Public Sub RestoreComponentState()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ResetComponentHeight()
        Dim stored As Integer = _utilities.MySettings.ItemIntData(_myElement.Filename)
        If stored <> Integer.MinValue And SelectCheckbox.Enabled Then
            _bchkBoxSelectNoEvent = True
            SelectCheckbox.Checked = stored < 0
            _bchkBoxSelectNoEvent = False
        End If
    End Sub
End Class
