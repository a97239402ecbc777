' Finds the installed copies of a product. Applications are read from the Uninstall key of the
' machine registry (HKLM Software\Microsoft\Windows\CurrentVersion\Uninstall), matched by bundle
' upgrade code, by upgrade code (through Software\Classes\Installer\UpgradeCodes), by the key name
' (AppId) or by a search on the display name. Device descriptions are found in the application
' archive folder, where the install step copies them into one folder per version.
Imports Microsoft.Win32

Public Class ClsVersionChecker

    ''' <summary>
    ''' Helper instance shared through TsmUtilitiesInstance; it supplies the registry reads, the
    ''' version comparison, the UUID conversion and the archive path used below.
    ''' </summary>
    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance

    Private Const UninstallPath As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall"
    Private Const UpgradeCodesPath As String = "Software\Classes\Installer\UpgradeCodes"

    ''' <summary>
    ''' DeviceDescription searches the archive folder and never the registry.
    ''' ApplicationByBundleUpgradeCode and ApplicationBySearch both fall to the Case Else scan,
    ''' which opens every Uninstall subkey.
    ''' </summary>
    Public Enum EAppType
        DeviceDescription
        ApplicationByBundleUpgradeCode
        ApplicationByUpgradeCode
        ApplicationById
        ApplicationBySearch
    End Enum

    ''' <summary>
    ''' What key means depends on appType: the subkey name for ById, the key name under UpgradeCodes
    ''' for ByUpgradeCode, and the bundle code for ByBundleUpgradeCode. Search is used for
    ''' DeviceDescription and BySearch. A missing Uninstall key or no match gives an empty list,
    ''' never Nothing.
    ''' </summary>
    Public Function IfProductIsInstalled(key As String, search As String, appType As EAppType,
                                         versionField As String, noOfVersionPoints As Integer) As List(Of RegElement)
        Dim found As New List(Of RegElement)
        If appType = EAppType.DeviceDescription Then
            Dim element As RegElement = FindDeviceDescription(search)
            If element IsNot Nothing Then found.Add(element)
            Return found
        End If

        Using uninstall As RegistryKey = Registry.LocalMachine.OpenSubKey(UninstallPath)
            If uninstall Is Nothing Then Return found
            Select Case appType
                Case EAppType.ApplicationById
                    AddIfPresent(found, uninstall, key, versionField, noOfVersionPoints)
                Case EAppType.ApplicationByUpgradeCode
                    Using upgrade As RegistryKey = Registry.LocalMachine.OpenSubKey(UpgradeCodesPath & "\" & key)
                        If upgrade IsNot Nothing Then
                            ' Each value name under the upgrade-code key is a product code.
                            ' ConvertUuid turns it into GUID text, which is uppercased and put in
                            ' braces so it matches an Uninstall subkey name. The unnamed default
                            ' value is skipped.
                            For Each productCode As String In upgrade.GetValueNames()
                                If productCode = "" Then Continue For
                                AddIfPresent(found, uninstall, "{" & _utilities.ConvertUuid(productCode).ToUpper() & "}", versionField, noOfVersionPoints)
                            Next
                        End If
                    End Using
                Case Else
                    For Each subKeyName As String In uninstall.GetSubKeyNames()
                        Using subKey As RegistryKey = uninstall.OpenSubKey(subKeyName)
                            If Matches(subKey, key, search, appType) Then
                                found.Add(CreateElement(subKey, subKeyName, versionField, noOfVersionPoints))
                            End If
                        End Using
                    Next
            End Select
        End Using
        Return found
    End Function

    ''' <summary>
    ''' Returns True only for a subkey that exists. A bundle code can be stored as a multi-string or
    ''' a single string, and both forms are compared ignoring case. A missing value becomes "",
    ''' which matches only an empty key.
    ''' </summary>
    Private Function Matches(subKey As RegistryKey, key As String, search As String, appType As EAppType) As Boolean
        If subKey Is Nothing Then Return False
        If appType = EAppType.ApplicationByBundleUpgradeCode Then
            Dim codes As Object = subKey.GetValue("BundleUpgradeCode")
            Dim codeList As String() = If(TryCast(codes, String()), New String() {CStr(If(codes, ""))})
            Return codeList.Any(Function(code) String.Equals(code, key, StringComparison.OrdinalIgnoreCase))
        End If
        Dim displayName As String = _utilities.GetStringRegValue(subKey, "DisplayName", "")
        ' An empty search matches nothing, so BySearch never returns every installed product.
        Return search <> "" AndAlso displayName.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0
    End Function

    ''' <summary>
    ''' A subkey that cannot be opened adds nothing to the list, so a product that is not installed
    ''' leaves found unchanged.
    ''' </summary>
    Private Sub AddIfPresent(found As List(Of RegElement), uninstall As RegistryKey, subKeyName As String,
                             versionField As String, noOfVersionPoints As Integer)
        Using subKey As RegistryKey = uninstall.OpenSubKey(subKeyName)
            If subKey IsNot Nothing Then found.Add(CreateElement(subKey, subKeyName, versionField, noOfVersionPoints))
        End Using
    End Sub

    ''' <summary>
    ''' Values that are missing become "" or 0. InstallerType is Bundle whenever a BundleUpgradeCode
    ''' value exists at all, whatever its content.
    ''' </summary>
    Private Function CreateElement(subKey As RegistryKey, subKeyName As String,
                                   versionField As String, noOfVersionPoints As Integer) As RegElement
        Dim element As New RegElement With {
            .Key = subKeyName,
            .Name = _utilities.GetStringRegValue(subKey, "DisplayName", ""),
            .LocalVersion = _utilities.GetVersion(versionField, subKey, noOfVersionPoints),
            .UninstallString = _utilities.GetStringRegValue(subKey, "UninstallString", ""),
            .InstallationDate = _utilities.GetLongRegValue(subKey, "InstallDate", 0),
            .BundleCachePath = _utilities.GetStringRegValue(subKey, "BundleCachePath", "")
        }
        element.InstallerType = If(subKey.GetValue("BundleUpgradeCode") Is Nothing, RegElement.PackageType.Msi, RegElement.PackageType.Bundle)
        Return element
    End Function

    ''' <summary>
    ''' The newest version folder under the archive folder named by search, or Nothing.
    ''' </summary>
    Private Function FindDeviceDescription(search As String) As RegElement
        ' Slashes become backslashes and then every "TSM\" is removed. Example: "TSM/Dev/A"
        ' becomes "TSM\Dev\A", then "Dev\A", which is appended to the archive path.
        Dim folder As String = _utilities.GetApplicationArchivePath() & "\" & Replace(Replace(search, "/", "\"), "TSM\", "")
        If Not Directory.Exists(folder) Then Return Nothing
        Dim newest As DirectoryInfo = Nothing
        For Each versionFolder As DirectoryInfo In New DirectoryInfo(folder).GetDirectories()
            ' IsNewVersion(current, candidate) = Greater means the candidate is newer. The first
            ' folder is the starting point, and a folder of equal version leaves the earlier one
            ' in place.
            If newest Is Nothing OrElse _utilities.IsNewVersion(newest.Name, versionFolder.Name) = TsmUtilities.CheckVersion.Greater Then
                newest = versionFolder
            End If
        Next
        If newest Is Nothing Then Return Nothing
        ' The folder's creation day becomes the installation date, passed to ConvertDateToLong as
        ' year, month and day strings. Key is the folder's full path, and Name stays unset.
        Dim created As Date = newest.CreationTime
        Return New RegElement With {
            .Key = newest.FullName,
            .LocalVersion = newest.Name,
            .InstallationDate = CLng(_utilities.ConvertDateToLong(created.Year.ToString, created.Month.ToString, created.Day.ToString))
        }
    End Function

End Class
