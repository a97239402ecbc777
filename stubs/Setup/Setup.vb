' Stand-in for the setup programs in the packages and for MsiExec.exe, which these machines lack.
' Run as a setup it reads package.ini beside itself ([package] Key, DisplayName, DisplayVersion,
' UpgradeCode, BundleUpgradeCode) and writes the product's key under HKLM ...\Uninstall in Mono's
' registry; a bundle is first copied to a package cache that its uninstall string points at.
' Run as "MsiExec /x{code}" or as a cached bundle with "/uninstall" it removes the key again.
Module Setup

    Private Const UninstallPath As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall\"
    Private Const UpgradeCodesPath As String = "Software\Classes\Installer\UpgradeCodes\"

    Function Main(args As String()) As Integer
        Dim commandLine As String = String.Join(" ", args)
        Dim removeAt As Integer = commandLine.IndexOf("/X", StringComparison.OrdinalIgnoreCase)
        If removeAt >= 0 Then
            Remove(commandLine.Substring(removeAt + 2).Trim())
            Return 0
        End If
        ' Mono hands a path with backslashes on as it was given, so they are read as separators here.
        Dim folder As String = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, "/"c))
        Dim package As Dictionary(Of String, String) = ReadPackage(Path.Combine(folder, "package.ini"))
        Dim key As String = package("Key")
        If commandLine.IndexOf("/uninstall", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Remove(key)
            Return 0
        End If
        Using product As RegistryKey = Registry.LocalMachine.CreateSubKey(UninstallPath & key)
            product.SetValue("DisplayName", package("DisplayName"))
            product.SetValue("DisplayVersion", package("DisplayVersion"))
            product.SetValue("InstallDate", Date.Today.ToString("yyyyMMdd"))
            If package.ContainsKey("BundleUpgradeCode") Then
                Dim cache As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Package Cache", key)
                Directory.CreateDirectory(cache)
                For Each file As String In Directory.GetFiles(folder)
                    IO.File.Copy(file, Path.Combine(cache, Path.GetFileName(file)), True)
                Next
                Dim cachedSetup As String = Path.Combine(cache, Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, "/"c)))
                product.SetValue("BundleUpgradeCode", New String() {package("BundleUpgradeCode")})
                product.SetValue("BundleCachePath", cachedSetup)
                product.SetValue("UninstallString", """" & cachedSetup & """ /uninstall")
            Else
                product.SetValue("UninstallString", "MsiExec.exe /I" & key)
            End If
        End Using
        If package.ContainsKey("UpgradeCode") Then
            Using upgrade As RegistryKey = Registry.LocalMachine.CreateSubKey(UpgradeCodesPath & Pack(package("UpgradeCode")))
                upgrade.SetValue(Pack(key), "")
            End Using
        End If
        Return 0
    End Function

    ''' <summary>Deletes the product's key and its entries under the upgrade codes.</summary>
    Private Sub Remove(key As String)
        Registry.LocalMachine.DeleteSubKeyTree(UninstallPath & key, False)
        Using upgradeCodes As RegistryKey = Registry.LocalMachine.OpenSubKey(UpgradeCodesPath, True)
            If upgradeCodes Is Nothing Then Return
            For Each code As String In upgradeCodes.GetSubKeyNames()
                Using upgrade As RegistryKey = upgradeCodes.OpenSubKey(code, True)
                    For Each product As String In upgrade.GetValueNames()
                        If String.Equals(product, Pack(key), StringComparison.OrdinalIgnoreCase) Then upgrade.DeleteValue(product)
                    Next
                End Using
            Next
        End Using
    End Sub

    ''' <summary>The packed form of a GUID that Windows Installer uses as a key name.</summary>
    Private Function Pack(guid As String) As String
        Dim hex As String = guid.Trim("{"c, "}"c).Replace("-", "").ToUpper()
        Dim packed As New Text.StringBuilder()
        For Each part As Integer() In {New Integer() {0, 8}, New Integer() {8, 4}, New Integer() {12, 4}}
            packed.Append(StrReverse(hex.Substring(part(0), part(1))))
        Next
        For i As Integer = 16 To 30 Step 2
            packed.Append(hex(i + 1)).Append(hex(i))
        Next
        Return packed.ToString()
    End Function

    Private Function ReadPackage(file As String) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        For Each line As String In IO.File.ReadAllLines(file)
            Dim equalsAt As Integer = line.IndexOf("="c)
            If equalsAt > 0 Then values(line.Substring(0, equalsAt).Trim()) = line.Substring(equalsAt + 1).Trim()
        Next
        Return values
    End Function

End Module
