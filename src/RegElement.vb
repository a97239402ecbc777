' Describes one software package and works out where it stands on this machine by comparing its
' local and online versions and probing the download cache (DWLTmp under the application data
' folder) and the application archive. Callers fill the properties, then call SetState, which
' writes ComponentState and LocalComponentState and returns the former. GetFileComponentUrl and
' CheckIfFileIsInCache use the same DWLTmp root, so folders built from ServerComponentUrl line up
' with the paths SetState probes.
Imports System.IO

Public Class RegElement
    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance

    'Determines the state of the downloaded file.
    '
    'NotInstalled - Installation not done.
    '   |-- FileNotLoaded - File not downloaded and not installed.
    '   |-- FileDownloadedButNotUnZipped - File downloaded but not unzipped.
    '   |-- FileUnzippedButNotInstalled - File unzipped but not installed.
    Public Enum InstallationState
        ''' <summary>
        ''' CheckError is -1, so the other members number from 0: NotInstalled is 0 through
        ''' FileUnzippedButNotInstalled at 6.
        ''' </summary>
        CheckError = - 1
        NotInstalled
        Older
        [Same]
        Newer
        FileNotLoaded
        FileDownloadedButNotUnZipped
        FileUnzippedButNotInstalled
    End Enum

    'Determines if the file is a setup or a bundle (online installer).
    '
    'MSI - Installs a single Software by a Windows Installer file
    'Bundle - Combines Pre-Requirements with Working Software - 
    ' http://wix.sourceforge.net/manual-wix3/main_burn.htm 
    Public Enum PackageType
        Msi
        Bundle
    End Enum


    ''' <summary>
    ''' Returns the number of dots (".").
    ''' </summary>
    Public Function GetNoOfVersionPoints() As Integer
        Dim sReplace As String = OnlineVersion
        GetNoOfVersionPoints = 0
        ' Counts dots as the length lost by removing them, e.g. "1.2.3" becomes "123", 5 - 3 = 2;
        ' an empty OnlineVersion gives 0.
        If Not OnlineVersion.Length = 0 Then
            sReplace = Replace(sReplace, ".", "")
            GetNoOfVersionPoints = OnlineVersion.Length - sReplace.Length
        End If
    End Function

    ''' <summary>
    ''' Returns the CreateFileURLComponent
    ''' </summary>
    Public Function GetFileComponentUrl() As String
        ' Turns the server path into a relative local one, e.g. "TSM/Tools/" becomes "TSM\Tools\",
        ' and creates that folder under DWLTmp if it is missing; only the relative path is
        ' returned.
        Dim sFileComponentUrl As String = Replace(ServerComponentUrl, "/", "\")
        If Not Directory.Exists(_utilities.ApplicationDataPath & "\DWLTmp\" & sFileComponentUrl) Then
            _utilities.MkDirTsm(_utilities.ApplicationDataPath & "\DWLTmp\" & sFileComponentUrl)
        End If
        GetFileComponentUrl = sFileComponentUrl
    End Function

    ''' <summary>
    ''' Determines if the file is already in the local cache
    ''' </summary>
    Public Function CheckIfFileIsInCache(ByVal sFileName As String) As Boolean
        ' sFileName is resolved relative to DWLTmp, matching the relative paths
        ' GetFileComponentUrl returns.
        If File.Exists(_utilities.ApplicationDataPath & "\DWLTmp\" & sFileName) Then
            CheckIfFileIsInCache = True
        Else
            CheckIfFileIsInCache = False
        End If
    End Function

    ''' <summary>
    ''' Determines the status of an application
    ''' </summary>
    Public Function SetState() As InstallationState
        Dim sFileNameOhneExt = Path.GetFileNameWithoutExtension(Filename)

        ' CheckError remains only when LocalVersion is set and none of the version branches below
        ' matches.
        ComponentState = InstallationState.CheckError
        If LocalVersion = "" Then
            Dim sFileNameArchivePath As String
            Dim sFileNameDestPath As String
            ' No separator is added before the version, e.g. "TSM/Tools/" and "2.1" give
            ' DWLTmp\TSM\Tools\2.1\; the archive path drops every "TSM\" segment, giving the
            ' archive path plus "\Tools\".
            sFileNameDestPath = _utilities.ApplicationDataPath & "\DWLTmp\" & Replace(ServerComponentUrl, "/", "\") & OnlineVersion & "\"
            sFileNameArchivePath = _utilities.GetApplicationArchivePath() & "\" & Replace(Replace(ServerComponentUrl, "/", "\"), "TSM\", "")

            ' Order matters: a leftover downloaded file wins over an unpacked folder, which wins
            ' over the archive.
            If File.Exists(sFileNameDestPath & Filename) Then
                ComponentState = InstallationState.FileDownloadedButNotUnZipped
            ElseIf Directory.Exists(sFileNameDestPath & sFileNameOhneExt) Then
                ComponentState = InstallationState.FileUnzippedButNotInstalled
            ElseIf Directory.Exists(sFileNameArchivePath & sFileNameOhneExt) And Not InstallationType.Equals("Application") Then
                If Directory.GetDirectories(sFileNameArchivePath & sFileNameOhneExt).Length = 0 Then
                    ComponentState = InstallationState.FileNotLoaded
                Else
                    ComponentState = InstallationState.Same
                End If
            Else
                ComponentState = InstallationState.FileNotLoaded
            End If
        Else
            ' Smaller (the online version is older) maps to Newer and Equal to Same; Greater, or a
            ' zero InstallationDate, leads to the cache probes.
            If _utilities.IsNewVersion(LocalVersion, OnlineVersion) = TsmUtilities.CheckVersion.Smaller Then
                ComponentState = InstallationState.Newer
            ElseIf _utilities.IsNewVersion(LocalVersion, OnlineVersion) = TsmUtilities.CheckVersion.Equal Then
                ComponentState = InstallationState.Same
            ElseIf InstallationDate = 0 Or _utilities.IsNewVersion(LocalVersion, OnlineVersion) = TsmUtilities.CheckVersion.Greater Then
                Dim sFileNameDestPath As String
                sFileNameDestPath = _utilities.ApplicationDataPath & "\DWLTmp\" & Replace(ServerComponentUrl, "/", "\") & OnlineVersion & "\"
                'Neue Version wird überprüft, ob File bereits herruntergeladen wurde
                If File.Exists(sFileNameDestPath & Filename) Then
                    'File bereits vorhanden, also nur Invoke Setup.
                    ComponentState = InstallationState.FileDownloadedButNotUnZipped

                ElseIf SetupName = "" And Directory.Exists(sFileNameDestPath & Destination) Then
                    ComponentState = InstallationState.FileUnzippedButNotInstalled
                ElseIf File.Exists(sFileNameDestPath & sFileNameOhneExt & "\" & SetupName) Then
                    ComponentState = InstallationState.FileUnzippedButNotInstalled
                Else
                    ComponentState = InstallationState.FileNotLoaded
                End If
            End If
        End If
        ' LocalComponentState copies the detailed state except when InstallationDate is 0, where
        ' it becomes NotInstalled; ComponentState and the return value stay detailed.
        LocalComponentState = ComponentState
        If InstallationDate = 0 Then
            'Not installed, but necessarry
            LocalComponentState = InstallationState.NotInstalled
        End If
        SetState = ComponentState
    End Function

    Property Name() As String = ""
    Property SetupName() As String = ""
    '"Software\Brarivik\Sysmac V2.50 Installer"
    Public Property Key() As String = ""
    Public Property LocalVersion() As String = ""
    Public Property UninstallString() As String = ""
    ''' <summary>
    ''' SetState treats 0 as not installed.
    ''' </summary>
    Public Property InstallationDate() As Long = 0
    Public Property InstallationType() As String = ""
    'Zugewiesene Priorität für das Later ("Zwischenablage") - nicht von der Datenbank
    Public Property Priority() As Long = 0
    ''' <summary>
    ''' Needed for
    ''' * Coppy Files
    ''' * Call Setup
    ''' * Delete Setup
    ''' </summary>
    Public Property Batch() As String = ""
    Public Property ServerBaseUrl() As String = ""
    Public Property ServerComponentUrl() As String = ""
    Public Property Filename() As String = ""

    Public Property OnlineVersion() As String = ""
    Public Property FileSizeInByte() As Long = 0
    Public Property FileDate() As Long = 0

    ''' <summary>
    ''' Both are set only by SetState; before it runs they hold the enum default 0, which is
    ''' NotInstalled.
    ''' </summary>
    Public Property ComponentState() As InstallationState
    Public Property LocalComponentState() As InstallationState

    Public Property Destination() As String = ""


    Public Property PostDowloadMessage7() As String = ""
    Public Property PostDowloadMessage9() As String = ""

    ''' <summary>
    ''' 0 = MSI, 1 = Bundle
    ''' </summary>
    Public Property InstallerType() As PackageType = PackageType.Msi

    ''' <summary>
    ''' Contains the location of the file under C:\Users\[USER]\AppData\Local\Package Cache\
    ''' </summary>
    Public Property BundleCachePath() As String = String.Empty

    'From DB: Restart_Blocker self developed in Visual Studio
    ''' <summary>
    ''' Liefert die Argumente, welche das Setup mit dem Restart_Blocker schliesst
    ''' </summary>
    Public Property RestartBlockArgument() As String = ""



    ''' <summary>
    ''' The value kept in the settings for a package taken into a download or install list: -1
    ''' (selected again on the next start) while it is still to be done, 0 once it is the same as
    ''' online, as CtlComponent stores a checked box as -1 and an unchecked one as 0.
    ''' </summary>
    Public Function EncodeCellDataForRegister() As Integer
        Return -1 * Convert.ToInt32(Not (ComponentState = InstallationState.Same))
    End Function

End Class
