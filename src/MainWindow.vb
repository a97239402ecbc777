' Builds the main window that scans, downloads and installs software components listed in an
' INI-style control.txt. Scan reads control.txt from beside the executable or from the configured
' URL. In web mode MDownload_Finish acts as a state machine driven by _loadCfgFileState: it
' fetches control.txt, then each listed component file in turn, and finally calls ShowSections.
' StartDownload starts one component transfer at a time, and each Finish event calls it again
' until nothing is left; then the user is offered StartInstall, which runs installers one after
' another while keeping the UI responsive with DoEvents. The flags for the whole cycle live in the
' shared TsmUtilities singleton, and the form talks to other controls by sending ClsMsgWriter
' messages, which it also receives in _eGlobalEvent_EventMsg.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Threading
Imports System.Globalization
Imports System.Resources
Imports log4net
Imports log4net.Core

Public Class MainWindow
    ''' <summary>
    ''' Shared logger for the form. The Verbose "+++" entries at the top of most handlers only trace
    ''' which handler was entered.
    ''' </summary>
    Private Shared ReadOnly Log As ILog = LogManager.GetLogger(GetType(MainWindow))
    ''' <summary>
    ''' Identifier used only to build the registry key whose Release value decides whether the title
    ''' gets the preliminary-version suffix in FormStart_Load.
    ''' </summary>
    Private ReadOnly tsmAppId As String = "139C3988-BB18-4499-97D8-C3EE6D43C0C2"
    ''' <summary>
    ''' Singleton holding the flags, paths, settings and localized texts that this form reads and
    ''' writes in every step of scan, download and install.
    ''' </summary>
    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance

    ''' EventMsgEventHandler ''''''''''''''''''''''
    Private WithEvents _eGlobalEvent As ClsMsgWriter = New ClsMsgWriter
    ''' Progress event definitions ''''''''''''''''
    Private WithEvents _downloadControl As ClsDownload
    ''' Other private definitions ''''''''''''''''
    Private _configIniFileWork As ClsIniFileWork
    ''' <summary>
    ''' Set to True only by the "UpdateWizard" message. It switches StartDownload, MDownload_Finish
    ''' and StartInstall to the self-update path, where the finished setup is started and the
    ''' process ends.
    ''' </summary>
    Private _bWizDwl As Boolean
    ''' <summary>
    ''' Element currently being downloaded, installed or deinstalled. The Finish and UnZip handlers
    ''' use its Filename for the UpdateIcon message, so it must be assigned before a download is
    ''' started.
    ''' </summary>
    Private _regElActfirstDwl As New RegElement
    ''' <summary>
    ''' Phase of the configuration load. EnLoadConfigFile means control.txt is downloading and
    ''' EnLoadFiles means component files are downloading. Any other value makes MDownload_Finish
    ''' treat the finished download as a component package.
    ''' </summary>
    Private _loadCfgFileState As EnState = EnState.EnStop
    ''' <summary>
    ''' Failed-finish counter checked against MaxRetries in MDownload_Finish. StartDownload resets
    ''' it to 0 for each component, and the "SetRetryCounterToMax" message pushes it to the limit so
    ''' the next failure stops retrying.
    ''' </summary>
    Private _retryCounter As Integer = 0
    ''' <summary>
    ''' Queue of component file URLs still to be fetched. The head is the file currently
    ''' downloading. Entries are unique because they are added only when not already present.
    ''' </summary>
    Private ReadOnly _configurationFileList As New List(Of String)
    ''' <summary>
    ''' URL at the head of the queue when its download was started. It is removed from the queue
    ''' when that download's Finish arrives.
    ''' </summary>
    Private _sDownload As String
    ''' <summary>
    ''' When not Nothing, StartDownload works on this one element instead of the container
    ''' selection, and MDownload_Finish skips the installation prompt. It is set by the
    ''' "SingleDownload" message and cleared after completion.
    ''' </summary>
    Private _singleDownload As RegElement = Nothing
    ''' <summary>
    ''' When not Nothing, StartInstall installs only this element. It is set by the
    ''' "SingleInstallation" message and cleared after the install loop.
    ''' </summary>
    Private _singleInstallation As RegElement = Nothing

    ''' Required for notification at change 
    Private Enum EnState
        ''' <summary>
        ''' Initial value before the first scan has started any loading.
        ''' </summary>
        EnStop
        EnLoadConfigFile
        ''' <summary>
        ''' Set while the section and component keys of control.txt are being read.
        ''' </summary>
        EnGetFiles
        EnLoadFiles
        ''' <summary>
        ''' Set once all component files are in place, or once retries are exhausted, so later
        ''' Finish events go to the component-download branch.
        ''' </summary>
        EnFilesLoaded
    End Enum

    ''' <summary>
    ''' Delegates matching the download event signatures, so that each handler can re-invoke itself
    ''' on the UI thread.
    ''' </summary>
    Public Delegate Sub FinishCallback(ByVal sender As Object, ByVal e As EventArgsFinishDownload)
    Public Delegate Sub ProgressCallback(ByVal sender As Object, ByVal e As EventArgsProgress)
    Public Delegate Sub ProgressInfoCallback(ByVal sender As Object, ByVal e As EventArgsString)
    Public Delegate Sub ProgressTextCallback(ByVal sender As Object, ByVal e As EventArgsString)
    Public Delegate Sub UnZipCallback(ByVal sender As Object, ByVal e As EventArgsInteger)

    ''' <summary>
    ''' Culture is set before InitializeComponent so the designer code already sees it.
    ''' </summary>
    Public Sub New()
        ' Pass the SystemLanguage of the entire application 
        ' here it may be something like "de" or "en"
        My.Application.ChangeUICulture("")
        'Content of newCulture will be used for local Datetime, Decimal etc data
        My.Application.ChangeCulture("")

        ' This call is required by the designer.
        InitializeComponent()
        ' Mono does not scale the container (own AutoScaleMode) after its designed size is set: give it the frame's scaled bounds
        SectionContainer.Bounds = panBorder.Bounds
        ' starting with a standard , well known GUI look/function
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        ' Applies the double-buffering style bits set just before, which reduces flicker on
        ' repaint.
        UpdateStyles()
    End Sub

    ''' <summary>
    ''' Order matters here. Logging is configured first (SetupLog4Net throws if its file is
    ''' missing), then the elevation check may end the process, then the title, folder migration,
    ''' language choice, message registration and column layout follow.
    ''' </summary>
    Private Sub FormStart_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SetupLog4Net("log4netConfig.xml")
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        ' Mono's Windows Forms raises Load again when the handle is recreated, so only Windows does this.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Me.ShowInTaskbar = False 'Only to be sure windows recreates the taskbar-item
            Me.ShowInTaskbar = True 'Update taskbar-item
        End If
        ' Brings the freshly started window to the foreground.
        NativeMethods.SetForegroundWindow(Me.Handle)
        ' Empties the component queue before any load. This has the same effect as Clear.
        While _configurationFileList.Count > 0
            _configurationFileList.RemoveAt(0)
        End While

        ' Only admings should be able to run TSM
        If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = False Then
            ' StartAsAdmin always ends this process with End, so the rest of Load runs only for
            ' users in the Administrators role.
            Log.Info("TSM not started as admin. Now trying to restart it with admin rights")
            StartAsAdmin()
        End If

        ' Generate Heading
        Me.Text = String.Format("{0} (V {1})", _utilities.SThisApplicationName, System.Windows.Forms.Application.ProductVersion)
        ' Any value other than exactly "RELEASE", including a missing value or key, appends the
        ' preliminary-version text to the title.
        If CStr(Registry.GetValue($"HKEY_LOCAL_MACHINE\SOFTWARE\Brarivik\Products\{tsmAppId}", "Release", "")) <> "RELEASE" Then
            Me.Text &= $" - {_utilities.GetText("PreliminaryVersion")}"
        End If

        ' Check if old folders are left in our delivery folder
        CheckOldFolderAndRename()

        ' then check if wizard has created any text for forcing a specific MUI 
        ' we are using the text language files for other things so as a thing apart just check for existence 
        ' and get the CLCID value 
        Try
            ' A wizard settings file, if present, overrides the OS language: its Language_German
            ' flag picks LCID 7, otherwise 9. Without the file, the parent culture of the user's
            ' UI language decides. For example, de-AT gives parent "de" and so 7, while fr-FR
            ' gives "fr" and falls back to 9.
            If System.IO.File.Exists(_utilities.MyWizXml) Then
                _utilities.MySettings = ClsSettings.XmlDeserialize(_utilities.MyWizXml)
                If _utilities.MySettings("Language_German") Then
                    _utilities.Lcid = 7 '&H7 'is German
                Else
                    _utilities.Lcid = 9 '&H9 'is default to English
                End If
            Else
                ' default here to a selection of German/UK-English if we are not forced
                Select Case System.Globalization.CultureInfo.GetCultureInfo(NativeMethods.GetUserDefaultUILanguage).Parent.Name.ToLower
                    Case "de"
                        _utilities.Lcid = 7 '&H7 'is German
                    Case "en"
                        _utilities.Lcid = 9 '&H9 'is especially English
                    Case Else
                        _utilities.Lcid = 9 '&H9 'is default to English
                End Select
            End If
        Catch ex As Exception
            ' A failure to read the settings is shown and logged but does not stop Load, so Lcid
            ' keeps its previous value.
            MessageBoxEx.Show(Me, ex.Message)
            Log.Fatal($"Failed to open {_utilities.MyWizXml}")
            Log.Fatal(ex.Message)
        End Try

        ' Registration must come before the "UpdateLng" send below, so this form's own EventMsg
        ' handler receives it and sets the localized labels.
        _eGlobalEvent.Register()
        'Set language and text 
        _eGlobalEvent.Send("Event", "UpdateLng", "", "")
        _utilities.GetApplicationArchivePath()
        ' Placeholder text, not localized, shown until the scan writes its own progress text.
        InstallCtl.ProgressInfo("Internal update requires a few moments")
        SectionContainer.Focus()

        ' setup original column size from inside Form Load event, wording is LCID depending refresh called ... 
        TableLayoutPanelStart.ColumnStyles(0) = New ColumnStyle(SizeType.Percent, 100)
        ' With column 0 set to 100 percent above, columns 1 to 5 get fixed pixel widths, so only
        ' column 0 grows or shrinks with the window. Column 5 is adjusted again by
        ' UpdateColumnHeadingsWidth.
        TableLayoutPanelStart.ColumnStyles(1) = New ColumnStyle(SizeType.Absolute, 90)
        TableLayoutPanelStart.ColumnStyles(2) = New ColumnStyle(SizeType.Absolute, 90)
        TableLayoutPanelStart.ColumnStyles(3) = New ColumnStyle(SizeType.Absolute, 73)
        TableLayoutPanelStart.ColumnStyles(4) = New ColumnStyle(SizeType.Absolute, 68)
        TableLayoutPanelStart.ColumnStyles(5) = New ColumnStyle(SizeType.Absolute, 87)

        ' after first creation now make sure each new column width is still within supported borders 
        ' and that each control is fully displayed even if some text needs to be cut from the control content
        UpdateColumnHeadingsWidth()
    End Sub

    ''' <summary>
    ''' The scan starts only after the window is visible. The release notes then appear once per new
    ''' version, controlled by a per-user registry flag.
    ''' </summary>
    Private Sub FormStart_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        Scan()

        Dim sKey As String = "HKEY_CURRENT_USER\Software\Brarivik Software\SolmeFen"
        ' The default of 1 means a missing value counts as a new version, so the notes show on
        ' first run.
        Dim oValue As Object = Registry.GetValue(sKey, "newVersion", 1)
        ' DirectCast requires the stored value to be an Integer, as a DWORD value is read. After
        ' showing the notes the flag is written back as 0.
        Dim newVersion As Integer = DirectCast(oValue, Integer)
        If (newVersion = 1) Then
            Dim rn As New ReleaseNotes
            rn.ShowDialog()
            Registry.SetValue(sKey, "newVersion", 0)
        End If
    End Sub

    ''' <summary>
    ''' Every close except one raised by Application.Exit is cancelled and routed through CloseTsm,
    ''' which may ask the user and then calls Application.Exit. That second FormClosing passes the
    ''' early Return, so there is no loop.
    ''' </summary>
    Private Sub Form_Start_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' with false here cross threading happens 
        ' The closing that Application.Exit raises itself goes through.
        If e.CloseReason = CloseReason.ApplicationExitCall Then Return
        e.Cancel = True
        CloseTsm()
    End Sub

    ' stop any redraw activity while resizing
    Private Sub Frm_Start_ResizeBegin(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeBegin
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        ' Redraw is suppressed during the drag; the ResizeEnd handler repaints once at the end.
        Me.ResizeRedraw = False
    End Sub

    ' once finished resizing do a complete redraw
    Private Sub Frm_Start_ResizeEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeEnd
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        Me.Refresh()
    End Sub

    Private Sub Frm_Start_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        If e.Control = True And e.Alt = True And e.KeyCode = Keys.I Then
            _utilities.ShowVersionHistory = Not _utilities.ShowVersionHistory
            _eGlobalEvent.Send("Event", "CloseAll", "", "")
            _eGlobalEvent.Send("Event", "HotKey", "", "")
        End If
        If e.KeyCode = Keys.F5 And _utilities.ScanStartPossible = True Then
            Scan()
        ElseIf e.KeyCode = Keys.N Then
            _utilities.GenerateJobFileState = TsmUtilities.GenerateJobFileEnum.NoGeneration
        ElseIf e.KeyCode = Keys.C Then
            _utilities.GenerateJobFileState = TsmUtilities.GenerateJobFileEnum.OneJobPerComponent
        End If
    End Sub

#Region "ClsDownload"

    ''' <summary>
    ''' Download events may arrive on a worker thread. Each handler re-enters itself through Invoke,
    ''' which blocks the worker until the UI thread has processed the call.
    ''' </summary>
    Private Sub MDownload_Progress(ByVal sender As System.Object, ByVal e As EventArgsProgress) Handles _downloadControl.Progress
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        ' InvokeRequired required compares the thread ID of the 
        ' calling thread to the the thread ID of the creating thread. 
        ' If these threads are different, it returns true. 
        If Me.InvokeRequired Then
            Dim d As New ProgressCallback(AddressOf MDownload_Progress)
            ' A new args object with the same byte counts is passed, so the UI call works on its
            ' own copy of the values.
            Me.Invoke(d, New Object() {Me, New EventArgsProgress(e.CurrentBytes, e.TotalBytes)})
        Else
            Me.InstallCtl.Progress(e.CurrentBytes, e.TotalBytes)
        End If
    End Sub

    ''' <summary>
    ''' ProgressText and ProgressInfo both end in the same InstallCtl.ProgressInfo call; only the
    ''' source event differs.
    ''' </summary>
    Private Sub MDownload_ProgressText(ByVal sender As System.Object, ByVal e As EventArgsString) Handles _downloadControl.ProgressText
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        Dim stringValue As String = e.StringValue
        ' InvokeRequired required compares the thread ID of the 
        ' calling thread to the the thread ID of the creating thread. 
        ' If these threads are different, it returns true. 
        If Me.InvokeRequired Then
            Dim d As New ProgressTextCallback(AddressOf MDownload_ProgressText)
            Me.Invoke(d, New Object() {Me, e})
        Else
            Me.InstallCtl.ProgressInfo(stringValue)
        End If
    End Sub

    ''' <summary>
    ''' Same marshalling as ProgressText: the event args are passed on unchanged to the UI-thread
    ''' call.
    ''' </summary>
    Private Sub MDownload_ProgressInfo(ByVal sender As System.Object, ByVal e As EventArgsString) Handles _downloadControl.ProgressInfo
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        Dim stringValue As String = e.StringValue
        ' InvokeRequired required compares the thread ID of the 
        ' calling thread to the the thread ID of the creating thread. 
        ' If these threads are different, it returns true. 
        If Me.InvokeRequired Then
            Dim d As New ProgressInfoCallback(AddressOf MDownload_ProgressInfo)
            Me.Invoke(d, New Object() {Me, e})
        Else
            Me.InstallCtl.ProgressInfo(stringValue)
        End If
    End Sub

    ''' <summary>
    ''' Central continuation after each transfer. It first checks whether retries are exhausted. On
    ''' success outside the wizard it branches by _loadCfgFileState (control.txt, component files,
    ''' or component packages). On wizard success it starts the setup and ends the process. On
    ''' failure it retries the config phases while the counter allows.
    ''' </summary>
    Private Sub MDownload_Finish(ByVal sender As System.Object, ByVal e As EventArgsFinishDownload) Handles _downloadControl.Finish
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        ' Handle the Publish events on the user interface thread.
        Dim boolValue As Boolean = e.BoolValue
        ' The values are read before the Invoke check, so the re-invoked call gets a fresh args
        ' object built from them.
        Dim exceptionValue As Exception = e.Exception
        Dim stringValue As String = e.StringValue
        If Me.InvokeRequired Then
            Dim d As New FinishCallback(AddressOf MDownload_Finish)
            Me.Invoke(d, New Object() {Me, New EventArgsFinishDownload(boolValue, exceptionValue, stringValue, e.IntegerValue)})
            Exit Sub
        End If

        ' Retrying stops when either this form's counter or the count reported in the event has
        ' reached MaxRetries. With MaxRetries 3, failures one to three are retried, and the fourth
        ' failure sees a counter of 3 here and stops.
        If ((Not boolValue) And ((_retryCounter >= _utilities.MaxRetries) Or (e.IntegerValue >= _utilities.MaxRetries))) Then
            MessageBoxEx.Show(Me, _utilities.GetText("tooManyDownloadRetries"), MessageBoxIcon.Warning)
            Log.Warn(_utilities.GetText("tooManyDownloadRetries"))
            ' Leaving the config phases means any later Finish takes the component branch.
            ' ShowSections then builds whatever was loaded so far and re-enables scanning.
            _loadCfgFileState = EnState.EnFilesLoaded
            ' unlock and update the user and try to return a propper TSM state 
            ShowSections()
            ' show info is set to end download process
            _eGlobalEvent.Send("Event", "PleaseCheckInternetConnection", "", "")
            ' Lets queued UI messages, such as the sent PleaseCheckInternetConnection update, be
            ' processed before returning.
            Application.DoEvents()
            Exit Sub
        End If

        ' Successful transfer outside self-update. The current loading phase decides what the
        ' finished file was.
        If (boolValue And (Not _bWizDwl)) Then
            ' remove the no longer needed temp file and rename to working file 
            If _loadCfgFileState = EnState.EnLoadConfigFile Then
                ' while known ConfigFile has now been downloaded do the next step 
                If File.Exists(stringValue) Then _utilities.KillTsm(stringValue)
                ' The finished file is expected at the reported path plus ".tmp". The old file has
                ' already been deleted above, and the .tmp is renamed into its place; a missing
                ' .tmp is only logged.
                If File.Exists($"{stringValue}.tmp") Then
                    _utilities.RenameTsm($"{stringValue}.tmp", stringValue)
                Else
                    Log.Warn(_utilities.GetText("downloadConfigFileFailed"))
                End If

                'check, if control.txt is already downloaded 
                _loadCfgFileState = EnState.EnGetFiles
                ' The marquee shows indefinite progress while control.txt is walked.
                InstallCtl.ProgressInfo(_utilities.GetText("checkingComponents"))
                InstallCtl.Marquee()
                ' Walks [main] Section_1, Section_2, ... and, inside each named section,
                ' UrlComponent_1, UrlComponent_2, .... Each walk stops at the first empty key or
                ' after 100 entries. For example, if Section_3 is missing, only two sections are
                ' read, whatever follows.
                Dim sSection, sUrl As String
                Dim iSection As Integer = 1
                ' this depends on the control.txt content so maybe very slow !
                ' sections
                Do
                    ' ReadValue returns "" for a missing key here, which ends the section walk.
                    sSection = _configIniFileWork.ReadValue("main", "Section_" + CStr(iSection))
                    If sSection = "" Then Exit Do
                    ' components in sections
                    Dim iComp As Integer = 1
                    Do
                        sUrl = _configIniFileWork.ReadValue(sSection, "UrlComponent_" + CStr(iComp))
                        If sUrl = "" Then Exit Do
                        ' A URL listed in several sections is queued only once.
                        If Not _configurationFileList.Contains(sUrl) Then
                            _configurationFileList.Add(sUrl)
                        End If
                        iComp += 1
                    Loop While iComp <= 100
                    iSection += 1
                Loop While iSection <= 100
                ' From here on each Finish is treated as a component file and handled in the
                ' EnLoadFiles branch below.
                _loadCfgFileState = EnState.EnLoadFiles

                ' Only the head is started now. Each later file is started from the EnLoadFiles
                ' branch when the previous one finishes, so downloads run strictly one after
                ' another.
                If _configurationFileList.Count > 0 Then
                    ' now load the files listed 
                    ' update _configurationFileList per section so list can easy be generated. 
                    ' downloaded files must be copied to a special folder in AppData to be easy detected. 
                    _sDownload = _configurationFileList.Item(0)
                    ' Source is the control.txt base URL plus the configured separator plus the
                    ' queued relative URL. The target is the config folder plus the file-name part
                    ' of that URL.
                    _downloadControl.DownloadFileAsync(_utilities.UrlOfControlTxt + _utilities.SSlashBackSign + _configurationFileList.Item(0), _utilities.ConfigFilesPath + "\" + _utilities.GetNameFromUrl(_configurationFileList.Item(0)), False, False, True)
                Else
                    ' Hard-coded German message for a control.txt without components. No download
                    ' is started and the state stays EnLoadFiles.
                    MessageBoxEx.Show(Me, "Control Datei enthält keine Komponenten!")
                    'No Files in configList
                End If
            Else
                ' we are running by configFile now ; remove most recent file from list

                If _loadCfgFileState = EnState.EnLoadFiles Then
                    ' Same delete-then-rename of the .tmp file as for control.txt, applied to each
                    ' component file.
                    If System.IO.File.Exists(stringValue) Then _utilities.KillTsm(stringValue)
                    If System.IO.File.Exists($"{stringValue}.tmp") Then
                        _utilities.RenameTsm($"{stringValue}.tmp", stringValue)
                    Else
                        Log.Warn(_utilities.GetText("softwareModuleNotLoaded"))
                    End If

                    ' Dequeues the file that just finished. The URLs are unique, so Remove drops
                    ' exactly that one entry.
                    If _sDownload <> "" Then
                        If _configurationFileList.Count > 0 Then
                            _configurationFileList.Remove(_sDownload)
                        End If
                    End If

                    ' Starts the next queued file; its Finish re-enters this branch. An empty
                    ' queue clears _sDownload.
                    If _configurationFileList.Count > 0 Then
                        _sDownload = _configurationFileList.Item(0)
                        _downloadControl.DownloadFileAsync(_utilities.UrlOfControlTxt + _utilities.SSlashBackSign + _configurationFileList.Item(0), _utilities.ConfigFilesPath + "\" + _utilities.GetNameFromUrl(_configurationFileList.Item(0)), False, False, True)
                    Else
                        _sDownload = ""
                    End If

                    ' Once the queue is empty all component files are present, so the sections are
                    ' built and the progress display is reset.
                    If _configurationFileList.Count = 0 Then
                        ' while all files from list are done do now the next step 
                        _loadCfgFileState = EnState.EnFilesLoaded
                        InstallCtl.ProgressInfo(_utilities.GetText("PTBuild"))
                        InstallCtl.Marquee()
                        ShowSections()

                        'opens each Section to register main-checkbox-handler
                        InstallCtl.ProgressInfo("")
                        InstallCtl.Reset()
                    End If
                Else
                    ' we are running actual downloads now evaluate for next action 

                    _eGlobalEvent.Send("Event", _regElActfirstDwl.Filename, "UpdateIcon", "")
                    ' Continues only when not aborted and either this was a single download, or
                    ' StartDownload reports that nothing more was started. If StartDownload starts
                    ' another package it returns True, and that package's Finish comes back here.
                    ' OrElse keeps StartDownload from running for a single download.
                    If (Not _utilities.GlobalAbortActive) AndAlso
                        ((_singleDownload IsNot Nothing) OrElse
                        (Not StartDownload())) Then
                        ' End of a single download: flags are reset, scanning is re-enabled, that
                        ' element's checkbox is disabled, and a scan is requested by message.
                        If _singleDownload IsNot Nothing Then
                            _eGlobalEvent.Send(ClsMsgWriter.MessageArg.EventType, "Set100Percent", "", "")
                            _eGlobalEvent.Send(ClsMsgWriter.MessageArg.ActionType, "ButCan.Disable", "", "")
                            MessageBoxEx.Show(Me, _utilities.GetText("AllDownloadsComplete"), MessageBoxIcon.Information)
                            _utilities.AskBeforeClosingTsm = False
                            _utilities.DownloadIsRunning = False
                            _utilities.ScanStartPossible = True 'enabling scan
                            _eGlobalEvent.Send(ClsMsgWriter.MessageArg.ActionType, "ButtonScan.Enable", "", "")
                            SectionContainer.EnableCheckBoxes = True
                            SectionContainer.DisableCheckBox(_singleDownload)
                            _eGlobalEvent.Send("Event", "SCAN", "", "")
                        End If

                        'Start Installation when all downloads are finished
                        Dim listShownMessages As New List(Of String)
                        ' Elements in the "INSTDD" state are handled right after download. Device
                        ' descriptions are moved into the archive here, without an installer.
                        Dim listRegEl As List(Of RegElement) = SectionContainer.GetSections("INSTDD") 'INSTDD
                        Dim iVal As Integer = listRegEl.Count
                        For i As Integer = 0 To iVal - 1
                            _regElActfirstDwl = listRegEl(i)
                            ' Only "DeviceDescription" has an action here; other types just get
                            ' their icon and buttons refreshed.
                            Select Case _regElActfirstDwl.InstallationType
                                Case "DeviceDescription"
                                    'Move Devicedescriptions to Archivordner
                                    MoveDownloadedComponent(_regElActfirstDwl)
                            End Select
                            InstallCtl.SetInfoText("")
                            _eGlobalEvent.Send("Event", _regElActfirstDwl.Filename, "UpdateIcon", "")
                            SectionContainer.EnableCheckBoxes = False
                            _eGlobalEvent.Send("Event", "ButtonUpdate", "", "")

                            ' Each distinct post-download message is shown once. The German text
                            ' is the key even when the English one is displayed.
                            If (Not _regElActfirstDwl.PostDowloadMessage7 = "") Then
                                If (Not listShownMessages.Contains(_regElActfirstDwl.PostDowloadMessage7)) Then
                                    listShownMessages.Add(_regElActfirstDwl.PostDowloadMessage7)
                                    Dim sPostDownloadMessage As String
                                    If _utilities.Lcid = 7 Then 'german = 7
                                        sPostDownloadMessage = _regElActfirstDwl.PostDowloadMessage7
                                    Else
                                        sPostDownloadMessage = _regElActfirstDwl.PostDowloadMessage9
                                    End If
                                    ' The stored text contains literal backslash-r-backslash-n
                                    ' sequences, which are turned into real line breaks here.
                                    sPostDownloadMessage = sPostDownloadMessage.Replace("\r\n", Environment.NewLine)
                                    Dim elements As List(Of RegElement) _
                                        = listRegEl.FindAll(Function(x) x.PostDowloadMessage7 = _regElActfirstDwl.PostDowloadMessage7)
                                    ' If several elements share the message, the box gets the
                                    ' default title. If only one has it, the title names that
                                    ' file.
                                    If elements.Count > 1 Then
                                        MessageBoxEx.Show(Me, sPostDownloadMessage, MessageBoxIcon.Information)
                                    Else
                                        MessageBoxEx.Show(Me, sPostDownloadMessage, _utilities.SThisApplicationName + " - " + _regElActfirstDwl.Filename, MessageBoxIcon.Information)
                                    End If
                                End If
                            End If
                        Next

                        ' Resets the package counter shown in the progress area.
                        _eGlobalEvent.Send("Event", "ResetPacketNumber", "", "")

                        ' After a single download, installation is not offered.
                        If _singleDownload IsNot Nothing Then
                            _singleDownload = Nothing
                            'While a single component was downloaded don't check Installation. 
                        Else

                            ' Elements in the "INST" state are ready to install. If there are any,
                            ' Yes runs StartInstall; if StartInstall returns False, or the user
                            ' answers No, a scan refreshes the view.
                            listRegEl = SectionContainer.GetSections("INST")
                            'INST
                            If listRegEl.Count > 0 Then
                                'Start Installation. two options "Before Download" or "After Downloads are finished"
                                Select Case MessageBoxEx.Show(Me, _utilities.GetText("MSG10"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                    ' StartInstall triggers its own scan at the end, so a scan is
                                    ' requested here only when it returns False.
                                    Case DialogResult.Yes
                                        If Not StartInstall() Then
                                            _eGlobalEvent.Send("Event", "SCAN", "", "") 'scan for new components installed/download
                                        End If
                                    Case Else
                                        _eGlobalEvent.Send("Event", "SCAN", "", "") 'scan for new components installed/download
                                End Select
                            End If
                        End If

                        ' iVal counts the INSTDD elements. If some were handled but nothing waits
                        ' for installation, a scan refreshes the view. On the single-download path
                        ' listRegEl still holds the INSTDD list, so this test is false there.
                        If iVal > 0 And listRegEl.Count = 0 Then
                            _eGlobalEvent.Send("Event", "SCAN", "", "") 'scan for new components installed/download
                        End If
                    End If
                End If
            End If
        Else
            ' The self-update package has finished. Its setup is started from the temporary
            ' download folder and the process ends at once.
            If boolValue And _bWizDwl Then
                'Run Installation
                Dim sComponentPath As String = _regElActfirstDwl.ServerComponentUrl.Replace("/", "\")

                ' The path is application data, then DWLTmp, then the component URL with
                ' backslashes, then the online version, then the setup name. Component path and
                ' version are joined without a separator.
                Process.Start(_utilities.ApplicationDataPath + "\DWLTmp\" + sComponentPath + _regElActfirstDwl.OnlineVersion + "\" + _regElActfirstDwl.SetupName)
                Log.Info("Closing TSM due to TSM self update")
                End
            Else
                ' Failure branch. The counter is raised first, so with MaxRetries 3 it reaches 1,
                ' 2 and 3 on the first three failures, each still retried.
                Log.Debug("Finish-> Wiederholen: " & CStr(_retryCounter))
                _retryCounter += 1
                If _retryCounter <= _utilities.MaxRetries Then
                    ' if we are running by configFile then file must be reloaded from next configFile entry 
                    If _loadCfgFileState = EnState.EnLoadConfigFile Then
                        ' A failed control.txt download is retried by re-reading the url key and
                        ' starting the same download again.
                        UpdateControlTxt()
                        Exit Sub
                    Else
                        ' A failed component file is retried at the head of the queue, so the
                        ' order of files is kept.
                        If _loadCfgFileState = EnState.EnLoadFiles Then
                            If _configurationFileList.Count = 0 Then
                                GoTo bDone
                            End If
                            _downloadControl.DownloadFileAsync(_utilities.UrlOfControlTxt + _utilities.SSlashBackSign + _configurationFileList.Item(0), _utilities.ConfigFilesPath + "\" + _utilities.GetNameFromUrl(_configurationFileList.Item(0)), True, False, True)
                            Exit Sub
                        End If
                    End If
                End If
                ' we return to the scan state here and there is no active running download process 
                _eGlobalEvent.Send("Event", "ButtonUpdate", "", "")
                ' Reached when a component package fails, or when the counter has passed
                ' MaxRetries in a config phase. No retry is started here; the buttons are updated
                ' and the progress is reset with the MSG7 text.
                _eGlobalEvent.Send("Action", "ButCan.Disable", "", "")
                InstallCtl.ProgressInfo(_utilities.GetText("MSG7"))
                InstallCtl.Reset()
            End If
        End If
bDone:
    End Sub

    ''' <summary>
    ''' Sent while a cached archive is being unpacked. It only refreshes the icon of the current
    ''' element.
    ''' </summary>
    Private Sub MDownload_UnZip(ByVal sender As System.Object, ByVal e As EventArgsInteger) Handles _downloadControl.UnZip
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        Dim intValue As Integer = e.IntegerValue
        ' InvokeRequired required compares the thread ID of the 
        ' calling thread to the the thread ID of the creating thread. 
        ' If these threads are different, it returns true. 
        If (Me.InvokeRequired) Then
            Dim d As New UnZipCallback(AddressOf MDownload_UnZip)
            Me.Invoke(d, New Object() {Me, New EventArgsInteger(intValue)})

        Else
            ' Uses the shared current element, so it must still point at the package being
            ' unpacked.
            _eGlobalEvent.Send("Event", _regElActfirstDwl.Filename, "UpdateIcon", "")
        End If
    End Sub
#End Region

#Region "Actions"
    Private Sub ActionCtrl_Load(sender As Object, e As EventArgs) Handles ActionCtrl.Load
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)

    End Sub

    ''' <summary>
    ''' Button IDs from the action control are dispatched here. IDs not listed are ignored.
    ''' </summary>
    Private Sub ActionCtrl_ButtonClick(sender As Object, e As EventArgsString) Handles ActionCtrl.ButtonClick
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        Log.Debug("ID:" & e.StringValue)
        Select Case e.StringValue
            Case "HELP"
                ' Explorer is given the quoted path of the localized help file beside the
                ' executable, so spaces in the path survive.
                System.Diagnostics.Process.Start("explorer", """" & System.Windows.Forms.Application.StartupPath & "\" & _utilities.GetText("HelpName") & """")
            Case "RELEASENOTES"
                Dim rln As New ReleaseNotes
                rln.ShowDialog()
            Case "DOWNLOAD"
                StartDownload()
            Case "INSTAL"
                'Start Installation. two options "Before Download" or "After Downloads are finished"
                If StartInstall() Then
                Else
                    ' A False result from StartInstall means nothing was installed, so the view is
                    ' rescanned.
                    Scan()
                End If
            Case "CANCEL"
                Log.Debug("ABORT" & e.StringValue)
                ' An abort runs once per operation. The flag is checked by the StartDownload loop
                ' and the install loops, and Scan clears it again.
                If _utilities.GlobalAbortActive = False Then
                    _utilities.GlobalAbortActive = True
                    _utilities.AskBeforeClosingTsm = False
                    _utilities.DownloadIsRunning = False

                    ' Stops the running transfer, then waits one second on the UI thread before
                    ' enabling and requesting a new scan.
                    _downloadControl.Abort()
                    Thread.Sleep(1000)
                    _utilities.ScanStartPossible = True 'enabling scan
                    _eGlobalEvent.Send("Event", "SCAN", "", "")
                Else
                    Log.Debug("utilities.globalAbortActive is already True. Abort will not be restarted.")
                End If
            Case "FOLDER"
                System.Diagnostics.Process.Start("explorer", """" & _utilities.GetApplicationArchivePath & """")
            Case "END"
                CloseTsm()
            Case "SCAN"
                Scan()
        End Select
    End Sub
#End Region

#Region "SectionContainer"
    Private Sub SectionContainer_Load(sender As Object, e As EventArgs) Handles SectionContainer.Load
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
    End Sub
    Private Sub SectionContainer_Resize(sender As Object, e As EventArgs) Handles SectionContainer.Resize
        ' some width may have changed so help evaluate if GUI needs to be updated
        UpdateColumnHeadingsWidth()
    End Sub

    ''' <summary>
    ''' Calling Focus inside the test already tries to take focus, so a failed attempt is
    ''' effectively retried on each timer tick.
    ''' </summary>
    Private Sub TimerSectionContainerFocus_Tick(sender As Object, e As EventArgs) Handles TimerSectionContainerFocus.Tick
        If SectionContainer.Focus = False Then
            SectionContainer.Focus()
        End If
    End Sub
#End Region

#Region "TopLogo"


    ''' <summary>
    ''' Hit-tests fixed rectangles in the image's design coordinates. X 41 to 62 and Y 9 to 24
    ''' selects German, X 74 to 93 selects English, and X 105 to 235 with Y 9 to 27 opens the
    ''' support link for the current language. A click at (50, 15), for example, sets LCID 7.
    ''' </summary>
    Private Sub PictureBox_DE_EN_Click(sender As Object, e As EventArgs) Handles PictureBox_DE_EN.Click
        Dim mArgs As MouseEventArgs = DirectCast(e, MouseEventArgs)
        ' mapping to the initial picture size not to the actual scaled PB client size 
        If ((mArgs.X >= 41) And (mArgs.X <= 62) And (mArgs.Y >= 9) And (mArgs.Y <= 24)) Then
            ' Language changes go out as "UpdateLng", so every listener, including this form,
            ' relabels itself.
            _utilities.Lcid = 7 '&H7 'is German
            _eGlobalEvent.Send("Event", "UpdateLng", "", "")
        End If
        If ((mArgs.X >= 74) And (mArgs.X <= 93) And (mArgs.Y >= 9) And (mArgs.Y <= 24)) Then
            _utilities.Lcid = 9 '&H9 'is English by default
            _eGlobalEvent.Send("Event", "UpdateLng", "", "")
        End If
        ' (105, 9) - (235, 27) 
        If ((mArgs.X >= 105) And (mArgs.X <= 235) And (mArgs.Y >= 9) And (mArgs.Y <= 27)) Then
            If _utilities.Lcid = 7 Then '&H7 Then 'is German
                ' The link comes from the support_7 or support_9 key in the [main] section of
                ' control.txt, with a built-in default. The reader exists only after the first
                ' Scan.
                Process.Start("explorer", _configIniFileWork.ReadValue("main", "support_7", "http://www.brarivik.com"))
            ElseIf _utilities.Lcid = 9 Then '&H9 Then 'is default to English
                Process.Start("explorer", _configIniFileWork.ReadValue("main", "support_9", "http://www.brarivik.com"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same three rectangles as the click handler, so the hand cursor appears exactly
    ''' where a click has an effect. Both must be changed together.
    ''' </summary>
    Private Sub PictureBox_DE_EN_MouseMove(sender As Object, eM As MouseEventArgs) Handles PictureBox_DE_EN.MouseMove
        ' mapping to the initial picture size not to the actual scaled PB client size 
        If ((eM.X >= 41) And (eM.X <= 62) And (eM.Y >= 9) And (eM.Y <= 24)) Then
            PictureBox_DE_EN.Cursor = Cursors.Hand
        ElseIf ((eM.X >= 74) And (eM.X <= 93) And (eM.Y >= 9) And (eM.Y <= 24)) Then
            PictureBox_DE_EN.Cursor = Cursors.Hand
            ' (105, 9) - (235, 27) 
        ElseIf ((eM.X >= 105) And (eM.X <= 235) And (eM.Y >= 9) And (eM.Y <= 27)) Then
            PictureBox_DE_EN.Cursor = Cursors.Hand
        Else
            PictureBox_DE_EN.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub PictureBox_DE_EN_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_DE_EN.MouseLeave
        PictureBox_DE_EN.Cursor = Cursors.Default
    End Sub
#End Region

#Region "event actions"
    ''' <summary>
    ''' Handles messages sent through ClsMsgWriter, by this form and by other listeners. The Key
    ''' selects the action; unknown keys are ignored.
    ''' </summary>
    Private Sub _eGlobalEvent_EventMsg(ByVal sender As Object, ByVal e As EventArgsMessage) Handles _eGlobalEvent.EventMsg
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        ' Sums the sizes of the selected items, counting each distinct non-empty name once. For
        ' example, (A,100), (A,100), (B,50) and ("",10) give two modules and 150 bytes.
        If e.Key = "UpdateSize" Then
            Log.Logger.Log(Nothing, Level.Trace, "Key: " & e.Key, Nothing)
            Dim tmpListSelectedComponentFromSection As List(Of Tuple(Of String, Long))
            Dim i As Integer = 0
            Dim iSize As Long = 0
            Dim alCheckDoublicatedFiles As List(Of String) = New List(Of String)()
            tmpListSelectedComponentFromSection = SectionContainer.GetNameAndSizeOfSelectedItems
            For Each item As Tuple(Of String, Long) In tmpListSelectedComponentFromSection
                If Not alCheckDoublicatedFiles.Contains(item.Item1) And item.Item1 <> "" Then
                    iSize = iSize + item.Item2
                    i = i + 1
                    alCheckDoublicatedFiles.Add(item.Item1)
                End If
            Next
            InstallCtl.SetSize(_utilities.FormatFileSize(iSize))
            'Set label for Number of modules all modules
            InstallCtl.SetTotalNumberAndSize(i, iSize)
        ElseIf e.Key = "UpdateWizard" Then
            Log.Logger.Log(Nothing, Level.Trace, "Key: " & e.Key, Nothing)
            ' Self-update mode stays on for this run. The user is informed, then StartDownload,
            ' which does not stop on an empty selection in this mode, fetches the update.
            _bWizDwl = True
            InstallCtl.SetInfoText("Download " & _utilities.SThisApplicationName & " Update")
            MessageBoxEx.Show(Me, _utilities.GetText("TsmUpdate"), _utilities.GetText("TsmUpdateTitle"), MessageBoxIcon.Information)
            StartDownload()
        ElseIf e.Key = "UpdateLng" Then
            Log.Logger.Log(Nothing, Level.Trace, "Key: " & e.Key, Nothing)
            ' Stores the language choice in the settings, which Scan writes back to the wizard
            ' file, and relabels the column headings.
            _utilities.MySettings("Language_German") = (_utilities.Lcid = 7)
            labInstVer.Text = _utilities.GetText("labInstVer")
            labActVer.Text = _utilities.GetText("labActVer")
            labelDelta.Text = _utilities.GetText("labelDelta")
            labSize.Text = _utilities.GetText("labSize")
            labSel.Text = _utilities.GetText("labSel")
        ElseIf e.Key = "SingleDownload" Then
            Log.Logger.Log(Nothing, Level.Trace, "Key: " & e.Key, Nothing)
            ' An ObjectValue that is not a RegElement is ignored without any action.
            Dim regEl As RegElement = TryCast(e.ObjectValue, RegElement)
            If regEl IsNot Nothing Then
                _singleDownload = regEl
                _eGlobalEvent.Send(ClsMsgWriter.MessageArg.ActionType, "ButCan.Enable", "", "")
                InstallCtl.SetSize(_utilities.FormatFileSize(regEl.FileSizeInByte))
                InstallCtl.SetTotalNumberAndSize(1, regEl.FileSizeInByte)
                StartDownload()
            End If
        ElseIf e.Key = "SingleInstallation" Then
            Log.Logger.Log(Nothing, Level.Trace, "Key: " & e.Key, Nothing)
            Dim regEl As RegElement = TryCast(e.ObjectValue, RegElement)
            If regEl IsNot Nothing Then
                _singleInstallation = regEl
                InstallCtl.SetSize(_utilities.FormatFileSize(regEl.FileSizeInByte))
                InstallCtl.SetTotalNumberAndSize(1, regEl.FileSizeInByte)
                StartInstall()
            End If

        ElseIf e.Key = "DeInstall" Then
            ' Finds the installed application whose Key equals StringValue1 and removes it. The
            ' window is minimized while the uninstaller runs, and the search stops after the first
            ' element handled.
            Log.Logger.Log(Nothing, Level.Trace, "Key: " & e.Key, Nothing)
            Dim objProcess1 As New System.Diagnostics.Process
            Dim sAfterSplit As String
            Dim listRegEl As List(Of RegElement)
            'get sections which contain installed apps
            listRegEl = SectionContainer.GetSections("ISINSTALL")
            ' The current window state is saved so it can be restored after the uninstaller
            ' finishes.
            Dim fws As FormWindowState = Me.WindowState
            Me.WindowState = FormWindowState.Minimized
            _utilities.DeinstallationIsRunning = True
            ' _regElActfirstDwl is overwritten while searching, so it no longer points at the last
            ' download afterwards.
            For i As Integer = 0 To listRegEl.Count - 1
                _regElActfirstDwl = listRegEl.Item(i)
                If _regElActfirstDwl.Key = e.StringValue1 _
                        And _regElActfirstDwl.InstallationType = "Application" _
                        And _regElActfirstDwl.UninstallString <> "" _
                Then
                    ' MSI packages are removed through msiexec. Other types run their cached
                    ' bundle with "/uninstall".
                    If _regElActfirstDwl.InstallerType = RegElement.PackageType.Msi Then
                        ' An MSI element whose uninstall string lacks msiexec is skipped, and the
                        ' search goes on to the next element.
                        If (InStr(_regElActfirstDwl.UninstallString.ToUpper, "MSIEXEC")) > 0 Then
                            InstallCtl.SetInfoText(_utilities.GetText("sIDDeInst") & " " & _regElActfirstDwl.Filename)
                            objProcess1.StartInfo.FileName = "MsiExec.exe"
                            ' The whole string is upper-cased and the executable name removed. For
                            ' example, "MsiExec.exe /I{P}" becomes " /I{P}", and the next line
                            ' turns it into " /X{P}".
                            sAfterSplit = _regElActfirstDwl.UninstallString.ToUpper.Replace("MSIEXEC.EXE", "")
                            objProcess1.StartInfo.Arguments = sAfterSplit.Replace("/I", "/X")
                            objProcess1.Start()
                            _utilities.AskBeforeClosingTsm = True
                            ' Polls the uninstaller every 100 ms while pumping messages, so the
                            ' window stays responsive. Meanwhile AskBeforeClosingTsm makes a close
                            ' request ask first.
                            Do Until objProcess1.HasExited
                                Application.DoEvents()
                                Threading.Thread.Sleep(100)
                            Loop
                            _utilities.AskBeforeClosingTsm = False
                            ' Already exited at this point; WaitForExit also waits for the
                            ' process's output handling to finish.
                            objProcess1.WaitForExit()
                            Exit For
                        End If
                    Else
                        InstallCtl.SetInfoText(_utilities.GetText("sIDDeInst") & " " & _regElActfirstDwl.Filename)
                        objProcess1.StartInfo.FileName = _regElActfirstDwl.BundleCachePath
                        objProcess1.StartInfo.Arguments = "/uninstall"
                        objProcess1.Start()
                        _utilities.AskBeforeClosingTsm = True
                        Do Until objProcess1.HasExited
                            Application.DoEvents()
                            Threading.Thread.Sleep(100)
                        Loop
                        _utilities.AskBeforeClosingTsm = False
                        objProcess1.WaitForExit()
                        Exit For
                    End If
                End If
            Next
            Me.WindowState = fws
            'scan for installed Applications
            _utilities.DeinstallationIsRunning = False

            ' A scan afterwards shows the changed installation state.
            _eGlobalEvent.Send("Event", "SCAN", "", "")
        ElseIf e.Key = "SCAN" Then
            Log.Logger.Log(Nothing, Level.Trace, "Key: " & e.Key, Nothing)
            'scan for installed Applications
            Scan()
        ElseIf e.Key = "SectionContainerFocus" Then
            Log.Logger.Log(Nothing, Level.Trace, "Key: " & e.Key, Nothing)
            SectionContainer.Focus()
        ElseIf e.Key = "SetRetryCounterToMax" Then
            ' The next failed download will then find the limit reached and stop retrying.
            _retryCounter = _utilities.MaxRetries
        End If
    End Sub
#End Region

#Region "Sub procedures"
    ''' <summary>
    ''' Relaunches the executable through the shell with the "runas" verb, which shows the UAC
    ''' prompt. Whether or not that works, this instance ends with End. On systems older than major
    ''' version 6 nothing is relaunched.
    ''' </summary>
    Private Sub StartAsAdmin()
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        If Environment.OSVersion.Version.Major >= 6 Then ' Running Windows Vista or higher (ProductVersion 6.x and above)
            Dim startInfo As New ProcessStartInfo() With {
                .FileName = Application.StartupPath & "\" & Application.ProductName
            }

            If Environment.OSVersion.Version.Major >= 6 Then
                ' The "runas"-verb shows the UAC-dialog and runs the application elevated.
                startInfo.Verb = "runas"
            End If

            ' No command-line arguments are passed to the elevated instance.
            startInfo.Arguments = ""
            startInfo.WindowStyle = ProcessWindowStyle.Normal
            startInfo.UseShellExecute = True
            Dim elevatedProcess As Process = Nothing

            ' Failure to start, including a declined UAC prompt, is shown and logged. The process
            ' still ends below.
            Try
                elevatedProcess = Process.Start(startInfo)
            Catch ex As Exception
                MessageBoxEx.Show(Me, ex.Message, "Error", MessageBoxIcon.Error)
                Log.Fatal("Starting as admin failed")
                Log.Fatal(ex.Message)
            Finally

                If elevatedProcess IsNot Nothing Then
                    elevatedProcess.Dispose()
                End If
            End Try
        End If

        ' End stops the process immediately, without raising FormClosing.
        Log.Info("Ending TSM now")
        End
    End Sub

    ''' <summary>
    ''' Renames folders to their current names. A "SW-Archiv" folder next to the archive becomes
    ''' "swc_archive", then the category subfolders in the archive and in DWLTmp\TSM are renamed.
    ''' </summary>
    Private Sub CheckOldFolderAndRename()
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        ' The parent of the archive path is the folder that holds both the old and the new archive
        ' folder names.
        Dim sParentPath As String = (New DirectoryInfo(_utilities.GetApplicationArchivePath())).Parent.FullName
        If Directory.Exists(sParentPath & "\SW-Archiv") Then
            _utilities.MoveDirectory(sParentPath & "\SW-Archiv", sParentPath & "\swc_archive", True)
        End If
        RenameOldFolder(_utilities.GetApplicationArchivePath)
        RenameOldFolder(_utilities.ApplicationDataPath + "\DWLTmp\TSM")
    End Sub

    ''' <summary>
    ''' Maps each old category folder name to its "swc_" name inside the given folder, passing True
    ''' to MoveDirectory each time.
    ''' </summary>
    Private Sub RenameOldFolder(folderName As String)
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        ' The trailing backslash lets each folder name be appended directly below.
        If Not folderName.EndsWith("\") Then folderName += "\"
        _utilities.MoveDirectory(folderName + "ia_hmi_plc", folderName + "swc_control_and_hmi", True)
        _utilities.MoveDirectory(folderName + "io-link", folderName + "swc_io-link", True)
        _utilities.MoveDirectory(folderName + "safety", folderName + "swc_safety_technology", True)
        _utilities.MoveDirectory(folderName + "interface_technology", folderName + "swc_interface_technology", True)
        _utilities.MoveDirectory(folderName + "ia_io_modules", folderName + "swc_fieldbus_technology", True)
        _utilities.MoveDirectory(folderName + "sensor_technology", folderName + "swc_sensor_technology", True)
        _utilities.MoveDirectory(folderName + "pactware", folderName + "swc_pactware", True)
    End Sub

    ''' <summary>
    ''' Refreshes everything. It returns at once if a scan or transfer is running, then writes the
    ''' settings and resets counters and buttons. It recreates the downloader and the INI reader,
    ''' picks local or web mode, and rebuilds the sections. In web mode the work continues
    ''' asynchronously in MDownload_Finish; in local mode it finishes here.
    ''' </summary>
    Private Sub Scan()
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        ' ScanStartPossible stays False until ShowSections, or an error path, sets it True again,
        ' so overlapping scans are refused.
        If (_utilities.ScanStartPossible = False) Then
            'scan is running do nothing
            Log.Warn("utilities.scanStartPossible = False -> Scanning not started")
            Exit Sub
        End If

        ' The busy cursor is cleared again in ShowSections.
        Cursor = Cursors.AppStarting

        ' Saves the settings, including the language chosen through "UpdateLng", before any other
        ' work.
        _utilities.MySettings.XmlSerialize(_utilities.MyWizXml)

        _utilities.GlobalAbortActive = False
        _InstallCtl.SetSize(_utilities.FormatFileSize(0))
        ' we are without actions
        _InstallCtl.SetTotalNumberAndSize(0, 0)
        _eGlobalEvent.Send("Action", "ButCan.Disable", "", "")
        _eGlobalEvent.Send("Action", "ButtonScan.Disable", "", "") 'Disable Scan because scanning is already running
        ' Blocks F5, the scan button and column updates for the duration of the scan.
        _utilities.ScanStartPossible = False
        _utilities.UpdateInstalledVersionTextDictionary()
        _utilities.UpdateInstalledVersionRegElementList()
        SectionContainer.Visible = False
        ' Assigning to a WithEvents field moves the Handles clauses to the new instance, so events
        ' of the previous downloader no longer reach this form.
        _downloadControl = New ClsDownload
        _configIniFileWork = New ClsIniFileWork

        ' A control.txt beside the executable switches to local mode. Files are then copied from
        ' the sw_updt folder and the separator becomes a backslash.
        If File.Exists(System.Windows.Forms.Application.StartupPath & "\" & "control.txt") Then
            _configIniFileWork.Path = Application.StartupPath & "\" & "control.txt"
            Log.Debug("Start Local Connection")
            ' local connection is used
            _utilities.UrlOfControlTxt = System.Windows.Forms.Application.StartupPath & "\sw_updt"
            _utilities.SSlashBackSign = "\"
            _utilities.TsmIsRunningInLocalMode = True
            ' The config folder must exist before component files are copied into it.
            If (Not Directory.Exists(_utilities.ConfigFilesPath)) Then _utilities.MkDirTsm(_utilities.ConfigFilesPath)
        Else
            ' http connection is used
            If (Not Directory.Exists(_utilities.ConfigFilesPath)) Then _utilities.MkDirTsm(_utilities.ConfigFilesPath)
            ' Web mode keeps its control.txt in the config folder and builds URLs with "/".
            _configIniFileWork.Path = _utilities.ConfigFilesPath & "\control.txt"
            Log.Debug("Start Web Connection")
            _utilities.SSlashBackSign = "/"
            _utilities.TsmIsRunningInLocalMode = False
        End If

        ' A missing control.txt is created with an empty Local key and a url key, so the web
        ' branch below finds a URL to download from.
        If Not File.Exists(_configIniFileWork.Path) Then
            Dim configFile As StreamWriter
            ' Create control.txt File in ConfigFilesPath
            configFile = New StreamWriter(_configIniFileWork.Path, False)
            configFile.WriteLine("[main]")
            configFile.WriteLine("Local=")
            configFile.WriteLine("url=pdb.brarivik.de/media/sw_updt")
            configFile.WriteLine("Version=1.0.0.0")
            configFile.WriteLine("Date=05.09.2012")
            configFile.Close()
        End If

        ' Temporary download folder for packages, created once.
        If Not Directory.Exists(_utilities.ApplicationDataPath & "\DWLTmp") Then _utilities.MkDirTsm(_utilities.ApplicationDataPath & "\DWLTmp")

        ' Removes the old sections before new ones are built, so stale entries do not remain.
        SectionContainer.DestroySections()
        Refresh()

        ' Lokale control.txt ?
        If (_configIniFileWork.ReadValue("main", "Local", "") = "") Then
            ' An empty Local key means control.txt is fetched from the url key. The rest of the
            ' scan happens in MDownload_Finish.
            UpdateControlTxt()
        Else ' Lokale control.txt exists
            ' Local branch: the same Section_n and UrlComponent_n walk as in the web path, but
            ' files are copied synchronously.
            _loadCfgFileState = EnState.EnGetFiles
            InstallCtl.ProgressInfo(_utilities.GetText("checkingComponents"))
            InstallCtl.Marquee()
            Dim sSection, sUrl, sPath, sTarget As String
            ' this depends on the control.txt content so maybe very slow !
            ' sections
            For iSection = 1 To 100
                sSection = _configIniFileWork.ReadValue("main", "Section_" & iSection)
                If sSection = "" Then Exit For
                ' components in sections
                For iComp = 1 To 100
                    sUrl = _configIniFileWork.ReadValue(sSection, "UrlComponent_" & iComp)
                    If sUrl = "" Then Exit For
                    ' The source is below the local sw_updt folder, with slashes turned into
                    ' backslashes.
                    sPath = _utilities.UrlOfControlTxt + "\" + sUrl.Replace("/", "\")
                    ' InStr is 1-based while Substring is 0-based, so this keeps what follows the
                    ' first "/". For example, "dir/file.ini" gives InStr 4 and Substring(4)
                    ' "file.ini". A URL without "/" gives 0 and is kept whole.
                    sTarget = _utilities.ConfigFilesPath & "\" + sUrl.Substring(InStr(sUrl, "/"))
                    ' Any existing copy is deleted before the new file is copied over it.
                    If File.Exists(sTarget) Then _utilities.KillTsm(sTarget)
                    _utilities.FileCopyTsm(sPath, sTarget)
                Next iComp
            Next iSection
            ' we are running local only 
            ShowSections()


            'opens each Section to register main-checkbox-handler
            InstallCtl.ProgressInfo("")
            InstallCtl.Reset()
        End If
        ' Sent in both modes; in web mode it goes out before the asynchronous downloads have
        ' finished.
        _eGlobalEvent.Send("Event", "UpdateComp", "", "")

    End Sub

    ''' <summary>
    ''' Walks the selected elements and starts work for the first one that has no unpacked setup in
    ''' the cache. If only the archive is cached it unpacks, otherwise it downloads, and then
    ''' returns True. The Finish handler calls this again for the next element. False means nothing
    ''' was started and the running flags are cleared.
    ''' </summary>
    Private Function StartDownload() As Boolean
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        Dim listRegEl As New List(Of RegElement)


        ' Scanning and the download button stay disabled until the chain ends.
        _eGlobalEvent.Send("Action", "ButtonScan.Disable", "", "") 'Disable Scan because scanning is already running
        _utilities.ScanStartPossible = False
        _utilities.AskBeforeClosingTsm = True
        _utilities.DownloadIsRunning = True
        _eGlobalEvent.Send("Action", "ButDl.Disable", "", "")
        SectionContainer.EnableCheckBoxes = False

        ' A single download replaces the container selection with just that element.
        If _singleDownload IsNot Nothing Then
            listRegEl.Add(_singleDownload)
        Else
            listRegEl = SectionContainer.GetSections("DWL")
            ' With nothing selected and no self-update pending, the user is told all downloads are
            ' complete and scanning is re-enabled.
            If ((listRegEl.Count = 0) And (Not _bWizDwl)) Then
                _eGlobalEvent.Send("Event", "Set100Percent", "", "")
                _eGlobalEvent.Send("Action", "ButCan.Disable", "", "")

                MessageBoxEx.Show(Me, _utilities.GetText("AllDownloadsComplete"), MessageBoxIcon.Information)
                _eGlobalEvent.Send("Event", "ResetPacketNumber", "", "")
                Log.Info("AllDownloadsComplete")
                ' Assigning to the function name sets the return value before Exit Function.
                StartDownload = False
                _utilities.AskBeforeClosingTsm = False
                _utilities.DownloadIsRunning = False
                _utilities.ScanStartPossible = True 'enabling scan
                Exit Function
            End If
        End If

        Dim sPackageName As String
        ' Each call walks the list from the start. Elements already handled are skipped because
        ' their unpacked setup is found in the cache.
        For i = 0 To listRegEl.Count - 1
            ' An abort stops the chain before any further element is started.
            If _utilities.GlobalAbortActive Then
                StartDownload = False
                _utilities.AskBeforeClosingTsm = False
                _utilities.DownloadIsRunning = False
                Exit Function
            End If

            ' Must be set before the transfer starts, because Finish and UnZip refer to it.
            _regElActfirstDwl = listRegEl.Item(i)
            ' Mid is 1-based and drops the last four characters, so the file name is taken to end
            ' in a four-character extension. For example, "pkg.zip" gives "pkg".
            sPackageName = Mid(_regElActfirstDwl.Filename, 1, _regElActfirstDwl.Filename.Length - 4)
            InstallCtl.SetInfoText(_regElActfirstDwl.Filename)

            ' If the unpacked setup is already cached, the element needs no work and the next one
            ' is checked.
            If Not _regElActfirstDwl.CheckIfFileIsInCache(_regElActfirstDwl.GetFileComponentUrl() + _regElActfirstDwl.OnlineVersion + "\" + sPackageName + "\" _
                                                          + _regElActfirstDwl.SetupName) Then

                ' The progress counter counts only elements that actually need a download or an
                ' unpack.
                _eGlobalEvent.Send("Event", "IncrementCurrentPacketNumber", "", "")

                ' A cached archive with no unpacked setup is only unpacked. The second flag passed
                ' to DownloadFileAsync below is True in that case.
                If Not _regElActfirstDwl.CheckIfFileIsInCache(_regElActfirstDwl.GetFileComponentUrl() + _regElActfirstDwl.OnlineVersion + "\" + _regElActfirstDwl.Filename) Then
                    ' Each component starts with a fresh retry budget.
                    _retryCounter = 0
                    If Directory.Exists(_utilities.ApplicationDataPath & "\DWLTmp\" & _regElActfirstDwl.GetFileComponentUrl() & _regElActfirstDwl.OnlineVersion) = False Then
                        _utilities.MkDirTsm(_utilities.ApplicationDataPath & "\DWLTmp\" & _regElActfirstDwl.GetFileComponentUrl() & _regElActfirstDwl.OnlineVersion)
                    End If
                    ' The target is DWLTmp, then the component path and version, then the archive
                    ' file name. The folder was created just above.
                    _downloadControl.DownloadFileAsync(_regElActfirstDwl.ServerBaseUrl + _utilities.SSlashBackSign + _regElActfirstDwl.ServerComponentUrl + _regElActfirstDwl.Filename, _utilities.ApplicationDataPath & "\DWLTmp\" & _regElActfirstDwl.GetFileComponentUrl() & _regElActfirstDwl.OnlineVersion & "\" & _regElActfirstDwl.Filename, True, False, False)
                    StartDownload = True
                    Exit Function
                    'Exit Function until Download is finished and restart StartDownload Method
                Else
                    'No download: unzip the archive already in the cache
                    _retryCounter = 0
                    _downloadControl.DownloadFileAsync(_regElActfirstDwl.ServerBaseUrl + _utilities.SSlashBackSign + _regElActfirstDwl.ServerComponentUrl + _regElActfirstDwl.Filename, _utilities.ApplicationDataPath & "\DWLTmp\" & _regElActfirstDwl.GetFileComponentUrl() & _regElActfirstDwl.OnlineVersion & "\" & _regElActfirstDwl.Filename, True, True, False)
                    StartDownload = True
                    Exit Function
                End If


            End If


        Next
        ' Reached when every element was already cached; the caller then moves on to the
        ' post-download handling.
        StartDownload = False
        _utilities.AskBeforeClosingTsm = False
        _utilities.DownloadIsRunning = False
    End Function

    ''' <summary>
    ''' In self-update mode this runs the downloaded setup elevated and ends the process. Otherwise
    ''' it installs the elements one after another. Applications get a silent MSI uninstall first,
    ''' then their setup runs. Device descriptions are copied into the archive. True means the
    ''' install loop ran; False means there was nothing to install.
    ''' </summary>
    Private Function StartInstall() As Boolean 'boolean
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        _eGlobalEvent.Send("Action", "ButtonScan.Disable", "", "") 'Disable Scan because scanning is already running
        _eGlobalEvent.Send("Action", "ButCan.Enable", "", "")
        _utilities.ScanStartPossible = False

        Dim listRegEl As New List(Of RegElement)
        Dim sLocComp As String
        Dim iVal As Integer
        Dim objProcess1, objProcess2 As Process
        Dim sAfterSplit, sPackagePath As String
        Dim fws As FormWindowState
        Dim bInstallerRestartsComputer As Boolean

        ' Self-update path: the setup receives the new and the current executable paths and takes
        ' over; this process ends immediately.
        If _bWizDwl Then
            Dim sNewExe As String
            Dim sCurrentExe As String
            Dim sSetup As String

            'Get and run _regElActfirstDwl
            Dim objProcess3 As New System.Diagnostics.Process

            ' Component URL converted to a local relative path, used for both the new executable
            ' and the setup below.
            Dim sComponentPath As String = _regElActfirstDwl.ServerComponentUrl.Replace("/", "\")

            sNewExe = _utilities.ApplicationDataPath + "\DWLTmp\" + sComponentPath + System.Windows.Forms.Application.ProductName + ".exe"
            sCurrentExe = System.Windows.Forms.Application.StartupPath + "\" + System.Windows.Forms.Application.ProductName + ".exe"
            sSetup = _utilities.ApplicationDataPath + "\DWLTmp\" + sComponentPath + _regElActfirstDwl.SetupName

            ' Each path is wrapped in quotes, so paths containing spaces arrive as two separate
            ' arguments.
            objProcess3.StartInfo.Arguments = """" + sNewExe + """" + " """ + sCurrentExe + """"
            objProcess3.StartInfo.FileName = sSetup
            objProcess3.StartInfo.UseShellExecute = True
            ' The "runas" verb requests elevation through UAC and needs UseShellExecute, set just
            ' above.
            objProcess3.StartInfo.Verb = "runas"
            objProcess3.Start()
            Log.Info("Close TSM due to self update")
            End
        Else
            'Start Installation
            SectionContainer.EnableCheckBoxes = False
            ' A single installation replaces the container selection with just that element.
            If _singleInstallation IsNot Nothing Then
                listRegEl.Add(_singleInstallation)
            Else
                'get sections which contain components for installation
                listRegEl = SectionContainer.GetSections("INST") 'INST
            End If
            ' Nothing to install: the user is informed, scanning is re-enabled, and the caller
            ' receives False and rescans.
            If listRegEl.Count = 0 Then
                MessageBoxEx.Show(Me, _utilities.GetText("MSG12"), MessageBoxIcon.Information)
                _utilities.ScanStartPossible = True
                StartInstall = False
                Exit Function
            End If

            ' From here on the result is True even if the loop is aborted or throws.
            iVal = listRegEl.Count
            StartInstall = True

            ' Two Process objects are reused for every element; only their StartInfo changes
            ' before each Start.
            objProcess1 = New System.Diagnostics.Process
            objProcess2 = New System.Diagnostics.Process
            ' The window is minimized during installation and its previous state restored
            ' afterwards, also on an exception.
            fws = Me.WindowState
            Me.WindowState = FormWindowState.Minimized
            ' The package counter is reset and then incremented once per element in the loop.
            _eGlobalEvent.Send("Event", "ResetPacketNumber", "", "") 'Reset Current Package number
            bInstallerRestartsComputer = False
            Try
                ' Any exception inside the loop jumps to the Catch below, which restores the UI
                ' and rescans.
                For i = 0 To iVal - 1
                    _eGlobalEvent.Send("Event", "IncrementCurrentInstallPacketNumber", "", "")
                    _regElActfirstDwl = listRegEl.Item(i)

                    ' Only "Application" and "DeviceDescription" have actions; other types just
                    ' get their icon and buttons refreshed.
                    Select Case _regElActfirstDwl.InstallationType
                        Case "Application"
                            ' silent uninstall
                            If _regElActfirstDwl.UninstallString <> "" _
                                    AndAlso (InStr(_regElActfirstDwl.UninstallString.ToUpper, "MSIEXEC")) > 0 Then
                                ' An existing MSI-based version is removed silently first, so the
                                ' new setup starts on a clean system.
                                InstallCtl.SetInfoText(_utilities.GetText("sIDDeInst") & " " & _regElActfirstDwl.Filename)
                                objProcess1.StartInfo.FileName = "MsiExec.exe"
                                sAfterSplit = _regElActfirstDwl.UninstallString.ToUpper
                                sAfterSplit = sAfterSplit.Replace("MSIEXEC.EXE", "")
                                sAfterSplit = sAfterSplit.Replace("/I", "/X")
                                ' For example, "MSIEXEC.EXE /I{P}" turns into " /X{P}" and then "
                                ' /qb /x{P}". The /qb option asks msiexec for a basic UI without
                                ' prompts.
                                objProcess1.StartInfo.Arguments = sAfterSplit.Replace("/X", "/qb /x")
                                ' The uninstaller runs while the UI keeps pumping messages in the
                                ' loop below.
                                objProcess1.Start()
                                _utilities.AskBeforeClosingTsm = True
                                Do Until objProcess1.HasExited
                                    Application.DoEvents()
                                    Threading.Thread.Sleep(10)
                                    ' An abort only stops the wait; the uninstaller keeps running.
                                    If _utilities.GlobalAbortActive Then
                                        Exit Do
                                    End If
                                Loop
                                _utilities.AskBeforeClosingTsm = False
                            End If
                            ' The package folder is the component path, then the version, then the
                            ' file name without its four-character extension.
                            sPackagePath = _regElActfirstDwl.ServerComponentUrl.Replace("/", "\") & _regElActfirstDwl.OnlineVersion & "\"
                            sPackagePath = sPackagePath + Mid(_regElActfirstDwl.Filename, 1, _regElActfirstDwl.Filename.Length - 4)
                            InstallCtl.SetInfoText(_utilities.GetText("sIDInst") & " " & _regElActfirstDwl.Filename)
                            ' A non-empty restart argument is passed to the setup and marks that a
                            ' reboot will be offered after the loop.
                            If _regElActfirstDwl.RestartBlockArgument.Length > 0 Then
                                objProcess2.StartInfo.Arguments = _regElActfirstDwl.RestartBlockArgument
                                bInstallerRestartsComputer = True
                            Else
                                objProcess2.StartInfo.Arguments = ""
                            End If
                            ' The setup is started from the unpacked package folder in DWLTmp.
                            objProcess2.StartInfo.FileName = _utilities.ApplicationDataPath + "\DWLTmp\" & sPackagePath & "\" & _regElActfirstDwl.SetupName
                            _utilities.AskBeforeClosingTsm = True
                            ' AskBeforeClosingTsm stays True while the setup runs, so closing the
                            ' window asks first.
                            objProcess2.Start()
                            Do Until objProcess2.HasExited
                                Application.DoEvents()
                                Threading.Thread.Sleep(10)
                                If _utilities.GlobalAbortActive Then
                                    Exit Do
                                End If
                            Loop
                            ' Runs only if the setup really exited with code 0. If the wait was
                            ' left through an abort, HasExited can be False and the archiving and
                            ' cleanup are skipped.
                            If objProcess2.HasExited AndAlso objProcess2.ExitCode = 0 Then
                                ' The user decides whether the setup files are copied into the
                                ' archive; the temporary copy is deleted either way.
                                If DialogResult.Yes = MessageBoxEx.Show(Me, String.Format(_utilities.GetText("MSGSaveSetupFiles"), SectionContainer.GetComponentTitle(_regElActfirstDwl.Filename)), MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
                                    'copy setup files to archive path
                                    Dim sArchivePath = _utilities.GetApplicationArchivePath & "\" & _regElActfirstDwl.ServerComponentUrl.Replace("/", "\").Replace("TSM", "")
                                    ' The archive target is built from the component path without
                                    ' "TSM", then the package name, then the version.
                                    sArchivePath = sArchivePath + Mid(_regElActfirstDwl.Filename, 1, _regElActfirstDwl.Filename.Length - 4)
                                    sArchivePath = sArchivePath + "\" & _regElActfirstDwl.OnlineVersion & "\"
                                    ' The setup files are copied from the temporary package folder
                                    ' to the archive path built above.
                                    _utilities.CopyDirectory(_utilities.ApplicationDataPath + "\DWLTmp\" & sPackagePath & "\", sArchivePath, True)
                                End If
                                'Delete DWLTmp Update Folder
                                _utilities.DeleteTsm(_utilities.ApplicationDataPath & "\DWLTmp\" & _regElActfirstDwl.ServerComponentUrl.Replace("/", "\") & _regElActfirstDwl.OnlineVersion & "\", True)
                            End If
                            ' Cleared again after each application, whether or not the setup
                            ' succeeded.
                            _utilities.AskBeforeClosingTsm = False
                        ' Device descriptions have no installer. Their files are copied into an
                        ' archive folder made of component path, package name and version, each
                        ' level created if missing.
                        Case "DeviceDescription"
                            ' copy files to archiv
                            Dim packageDestinationFolder As String = _utilities.GetApplicationArchivePath()
                            ' Each level of the archive path is created before the next one is
                            ' appended to it.
                            packageDestinationFolder += "\" & _regElActfirstDwl.GetFileComponentUrl()
                            If Not Directory.Exists(packageDestinationFolder) Then _utilities.MkDirTsm(packageDestinationFolder)
                            ' The package name is the file name without its last four characters,
                            ' as in StartDownload.
                            packageDestinationFolder += _regElActfirstDwl.Filename.Substring(0, _regElActfirstDwl.Filename.Length - 4)
                            If Not Directory.Exists(packageDestinationFolder) Then _utilities.MkDirTsm(packageDestinationFolder)
                            packageDestinationFolder += "\" & _regElActfirstDwl.OnlineVersion
                            If Not Directory.Exists(packageDestinationFolder) Then _utilities.MkDirTsm(packageDestinationFolder)

                            InstallCtl.SetInfoText(_utilities.GetText("MSG8"))

                            ' The source folder in DWLTmp is the component path plus the package
                            ' name.
                            Dim packageTempFolder As String = _utilities.ApplicationDataPath + "\DWLTmp\" _
                                                              + _regElActfirstDwl.GetFileComponentUrl() + _regElActfirstDwl.Filename.Substring(0, _regElActfirstDwl.Filename.Length - 4)
                            Try
                                ' Copies only the top-level files of the source folder; subfolders
                                ' are not copied.
                                Dim files() As String = Directory.GetFiles(packageTempFolder)
                                For Each sCur As String In files
                                    Dim oFInfo As New FileInfo(sCur)
                                    _utilities.FileInfoCopyTo(oFInfo, packageDestinationFolder & "\" & oFInfo.Name, True)
                                Next
                                ' The temporary folder is deleted only after all files were
                                ' copied.
                                _utilities.DeleteTsm(packageTempFolder, True)

                            Catch ex As Exception
                                ' A failed copy is logged and the loop moves on to the next
                                ' element.
                                Log.Warn(ex.ToString)
                            End Try
                    End Select

                    ' Each element gets a UI refresh, whatever its type.
                    InstallCtl.SetInfoText("")
                    _eGlobalEvent.Send("Event", _regElActfirstDwl.Filename, "UpdateIcon", "")
                    SectionContainer.EnableCheckBoxes = False
                    _eGlobalEvent.Send("Event", "ButtonUpdate", "", "")
                    ' The current element is completed first; only then does an abort stop the
                    ' loop.
                    If _utilities.GlobalAbortActive Then
                        'Abort Installation
                        Exit For
                    End If
                Next i

                ' The window is restored before any final message box is shown.
                Me.WindowState = fws
                ' The completion message is skipped after an abort.
                If Not _utilities.GlobalAbortActive Then MessageBoxEx.Show(Me, _utilities.GetText("AllActionsFinished"), MessageBoxIcon.Information)
                ' If any element had a restart argument, a reboot is offered. Yes runs "shutdown
                ' -r -t 10", a restart after ten seconds, and exits the application.
                If bInstallerRestartsComputer Then
                    'restart computer yes/no
                    If DialogResult.Yes = MessageBoxEx.Show(Me, _utilities.GetText("MSGReboot"), _utilities.SThisApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
                        ' Launches the CMD-Tool and performs a reboot.
                        Dim ps As New ProcessStartInfo() With {
                            .WindowStyle = ProcessWindowStyle.Hidden,
                            .Arguments = " -r -t 10",
                            .FileName = "shutdown"
                        }
                        ' The shutdown command runs with a hidden window.
                        Process.Start(ps)
                        ' Closes our application so we don't face any issues during the reboot.
                        Application.Exit()
                    End If
                End If

                ' The single installation's checkbox is disabled and the field cleared, so the
                ' next call uses the container selection again.
                If _singleInstallation IsNot Nothing Then
                    SectionContainer.DisableCheckBox(_singleInstallation)
                    _singleInstallation = Nothing
                End If
                _eGlobalEvent.Send("Event", "ResetPacketNumber", "", "")
                ' After an abort, the CANCEL handler has already re-enabled scanning and requested
                ' a scan, so neither is done here.
                If Not _utilities.GlobalAbortActive Then
                    _utilities.ScanStartPossible = True 'enabling scan
                    _eGlobalEvent.Send("Event", "SCAN", "", "")
                End If
            Catch ex As Exception
                ' Any failure in the loop restores the window and the checkboxes, shows the
                ' message and rescans.
                Me.WindowState = fws
                SectionContainer.EnableCheckBoxes = True
                _utilities.AskBeforeClosingTsm = False
                MessageBoxEx.Show(Me, "Exception: " + ex.Message, MessageBoxIcon.Error)

                'enabling scan
                _utilities.ScanStartPossible = True
                ' start new wizard scan
                _eGlobalEvent.Send("Event", "SCAN", "", "")
            End Try
        End If
    End Function

    ''' <summary>
    ''' Called for every user close and for the END button. With a transfer or installer marked
    ''' active the user must confirm; No keeps the application open because FormClosing was
    ''' cancelled. In both cases the jobs file is written before Application.Exit.
    ''' </summary>
    Private Sub CloseTsm()
        ' AskBeforeClosingTsm is True from StartDownload until the chain ends, and while an
        ' installer or uninstaller runs.
        If _utilities.AskBeforeClosingTsm Then
            If MessageBoxEx.Show(Me, _utilities.GetText("NotAllActionsFinished"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' In this branch a transfer was started, so the downloader exists.
                _downloadControl.Abort()
                _utilities.GlobalAbortActive = True
                WriteJobsFile()
                Log.Info("Closing TSM now")
                Application.Exit()
            End If
        Else
            ' The downloader is Nothing before the first Scan. The Abort call below is therefore
            ' wrapped, and its failure is only logged.
            WriteJobsFile()
            Log.Info("Closing TSM now")
            Try
                _downloadControl.Abort()
            Catch ex As Exception
                Log.Error("Me._downloadControl.Abort() failed")
                Log.Error(ex.ToString())
            End Try
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Reads the url key from the current control.txt and, if set, downloads a fresh control.txt
    ''' from that URL into the config folder. The rest is done by MDownload_Finish in the
    ''' EnLoadConfigFile state. An empty url key is only reported with the file path.
    ''' </summary>
    Private Sub UpdateControlTxt()
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)
        ' The URL read here also becomes the base for the component file downloads that follow.
        _utilities.UrlOfControlTxt = _configIniFileWork.ReadValue("main", "url", "")
        If Not _utilities.UrlOfControlTxt = "" Then
            InstallCtl.SetInfoText(_utilities.GetText("UpdateConfigFile"))
            InstallCtl.ProgressInfo(_utilities.GetText("PTConnect"))
            InstallCtl.Marquee()
            ' The state must be set before the download starts, so its Finish takes the
            ' config-file branch.
            _loadCfgFileState = EnState.EnLoadConfigFile

            'used for start download with background worker
            _downloadControl.DownloadFileAsync(_utilities.UrlOfControlTxt + "/control.txt", _utilities.ConfigFilesPath + "\control.txt", False, False, True)

        Else
            ' Without a url key nothing is downloaded and the state is left unchanged.
            MessageBoxEx.Show(Me, _utilities.GetText("controlTxtDoesNotExist") + _configIniFileWork.Path, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Configures log4net from the given XML file. A relative path is resolved against the current
    ''' directory, and a missing file throws FileNotFoundException.
    ''' </summary>
    Private Sub SetupLog4Net(ByVal filePath As String)
        If Not System.IO.File.Exists(filePath) Then
            Throw New FileNotFoundException(filePath)
        End If
        ' Logging does not use the file until this call has run.
        log4net.Config.XmlConfigurator.Configure(New IO.FileInfo(filePath))
    End Sub

    ''' <summary>
    ''' Builds the section container from the INI reader and ends a scan. It shows the container,
    ''' re-enables scanning and the scan button, and resets the cursor. It is called on the UI
    ''' thread, either from Scan or from the marshalled Finish handler.
    ''' </summary>
    Private Sub ShowSections()
        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)

        SectionContainer.InitSections(_configIniFileWork)
        ' The container is shown only while it still exists, which can fail to hold while the form
        ' is closing.
        If Not SectionContainer.IsDisposed Then SectionContainer.Visible = True
        ' reset all options inside elements and show matching icons 
        SectionContainer.RestoreScrollbar()
        ' Marks that the initial scan has finished, in the shared utilities.
        _utilities.InitialScanFinished = True
        ' Scanning must be enabled again before UpdateColumnHeadingsWidth, which does nothing
        ' while a scan runs.
        _utilities.ScanStartPossible = True
        UpdateColumnHeadingsWidth()

        ' Ends the busy cursor set in Scan.
        Cursor = Cursors.Default

        ' Re-enables the scan button and refreshes the other buttons; Cancel stays disabled while
        ' nothing runs.
        _eGlobalEvent.Send("Action", "ButtonScan.Enable", "", "")
        _eGlobalEvent.Send("Event", "ButtonUpdate", "", "")
        _eGlobalEvent.Send("Action", "ButCan.Disable", "", "")
    End Sub

    ''' <summary>
    ''' Moves an unpacked device description from DWLTmp into the archive. The target is the
    ''' component path without "TSM\", then the Destination or the package name, then the version.
    ''' The temporary package folder is deleted, and so is its version folder if that is left empty.
    ''' Any exception is logged and gives False.
    ''' </summary>
    Public Function MoveDownloadedComponent(packageRegistryElement As RegElement) As Boolean

        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)

        ' The archive root is created first if missing, and then each nested level below it.
        Dim packageDestinationFolder As String = _utilities.GetApplicationArchivePath()
        If Not Directory.Exists(packageDestinationFolder) Then _utilities.MkDirTsm(packageDestinationFolder)
        ' Slashes become backslashes and the "TSM\" part is removed, so the archive keeps only the
        ' category path.
        packageDestinationFolder += "\" & Replace(Replace(packageRegistryElement.GetFileComponentUrl(), "/", "\"), "TSM\", "")
        If Not Directory.Exists(packageDestinationFolder) Then _utilities.MkDirTsm(packageDestinationFolder)

        ' A non-empty Destination replaces the package name as the folder name. For example, an
        ' empty Destination with "drv.zip" gives "drv".
        If packageRegistryElement.Destination <> "" Then
            packageDestinationFolder += packageRegistryElement.Destination
        Else
            packageDestinationFolder += packageRegistryElement.Filename.Substring(0, packageRegistryElement.Filename.Length - 4)
        End If
        ' The version folder below is created only after its parent exists.
        If Not Directory.Exists(packageDestinationFolder) Then _utilities.MkDirTsm(packageDestinationFolder)
        ' Each archived version gets its own folder, so different versions sit side by side.
        packageDestinationFolder += "\" & packageRegistryElement.OnlineVersion
        If Not Directory.Exists(packageDestinationFolder) Then _utilities.MkDirTsm(packageDestinationFolder)

        InstallCtl.SetInfoText(_utilities.GetText("CopyDeviceDescriptionFiles"))

        ' The source is DWLTmp, then component path and version, then the file name without
        ' extension, the folder the archive was unpacked into.
        Dim packageTempFolder As String = _utilities.ApplicationDataPath + "\DWLTmp\" _
                                        + packageRegistryElement.GetFileComponentUrl() + packageRegistryElement.OnlineVersion + "\" + System.IO.Path.GetFileNameWithoutExtension(packageRegistryElement.Filename)

        ' Copying, deleting and checking the folder are all guarded together; any failure returns
        ' False without undoing a partial copy.
        Try
            ' move directory ... 
            _utilities.CopyDirectory(packageTempFolder, packageDestinationFolder, True)
            ' ... and delete old Installer-Folder
            _utilities.DeleteDirectory(packageTempFolder)
            ' if the version folder is then empty DeleteTsm it ...
            packageTempFolder = _utilities.ApplicationDataPath + "\DWLTmp\" + packageRegistryElement.GetFileComponentUrl() + packageRegistryElement.OnlineVersion
            ' The version folder is removed only when it holds no files and no subfolders, so
            ' other packages of that version stay.
            If ((Directory.GetFiles(packageTempFolder)).Length = 0) And
                ((Directory.GetDirectories(packageTempFolder)).Length = 0) Then
                _utilities.DeleteDirectory(packageTempFolder)
            End If
            ' The caller in MDownload_Finish does not use the result.
            Return True
        Catch ex As Exception
            Log.Warn(ex.ToString)
            ' Failures are logged as warnings rather than shown to the user.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the collected jobs as indented XML without a declaration to "tsm.jobs" in the jobs
    ''' folder, replacing an existing file. Nothing is written unless job writing has started.
    ''' </summary>
    Private Sub WriteJobsFile()
        ' JobsFileWritingStarted guards the write, so nothing is written before any job has been
        ' recorded.
        If _utilities.JobsFileWritingStarted Then
            Dim sb As New Text.StringBuilder
            ' Indented output without an XML declaration, as the settings below specify.
            Dim xmlSettings As New XmlWriterSettings With {
                .Indent = True,
                .OmitXmlDeclaration = True
            }

            ' The XmlWriter must be disposed before sb is read, so that all buffered output is
            ' flushed into the builder.
            Using writer As XmlWriter = XmlWriter.Create(sb, xmlSettings)
                _utilities.JobsFile.WriteTo(writer)
            End Using

            ' The path is ApplicationDataPath plus JobFilesPath plus the file name, concatenated
            ' without an added separator.
            Dim strmwtr As New StreamWriter(_utilities.ApplicationDataPath + _utilities.JobFilesPath + "tsm.jobs")
            strmwtr.Write(sb.ToString)
            strmwtr.Close()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the last heading column aligned with the container columns. When the container shows a
    ''' vertical scrollbar, column 5 is set to 104 pixels, otherwise to 87. Nothing happens while a
    ''' scan or transfer blocks scanning.
    ''' </summary>
    Private Sub UpdateColumnHeadingsWidth()
        ' While ScanStartPossible is False, for example during a scan, the widths are left
        ' unchanged.
        If _utilities.ScanStartPossible Then
            ' The scrollbar takes width from the container, so the heading column is widened while
            ' the scrollbar is visible.
            If SectionContainer.VerticalScroll.Visible Then
                ' in case a vertical scroll bar is visible the widht of the scrollbar is added 
                ' with the resulzt that each LCID gat a different column width setup but holds a
                ' visual alignment of all columns 
                If Math.Abs(TableLayoutPanelStart.ColumnStyles(5).Width - 100) > 0.1 Then
                    ' The table is repainted right away so the headings follow the new width.
                    TableLayoutPanelStart.ColumnStyles(5) = New ColumnStyle(SizeType.Absolute, 104)
                    TableLayoutPanelStart.Refresh()
                End If
            Else
                ' in case a vertical scroll bar is not visible this set column width 
                If Math.Abs(TableLayoutPanelStart.ColumnStyles(5).Width - 83) > 0.1 Then
                    ' we act as if column width changed during resize ...
                    TableLayoutPanelStart.ColumnStyles(5) = New ColumnStyle(SizeType.Absolute, 87)
                    ' The table is repainted after the width returns to the no-scrollbar value.
                    TableLayoutPanelStart.Refresh()
                End If
            End If
        End If
    End Sub
#End Region

End Class
