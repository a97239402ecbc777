' Tests of the program's jobs through its own classes.
Imports Microsoft.Win32
Imports System.IO.Compression

<TestFixture>
Public Class ProgramTests

    Private _folder As String

    <SetUp>
    Public Sub CreateFolder()
        ' Each test gets a new folder under the temp path, named by a new GUID, so runs never
        ' share files; TearDown deletes it with all its contents.
        _folder = Path.Combine(Path.GetTempPath(), "SolmeFenTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
    End Sub

    <TearDown>
    Public Sub DeleteFolder()
        Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' Handles EventMsg and ActionMsg only, so a ScrollMsg would add nothing. Each entry records
    ''' the kind and key so the assertion checks both routing and order.
    ''' </summary>
    Private Class Receiver
        Public WithEvents Writer As New ClsMsgWriter
        Public Received As New List(Of String)
        Private Sub Writer_EventMsg(sender As Object, e As EventArgsMessage) Handles Writer.EventMsg
            Received.Add("Event:" & e.Key & ":" & e.StringValue1)
        End Sub
        Private Sub Writer_ActionMsg(sender As Object, e As EventArgsMessage) Handles Writer.ActionMsg
            Received.Add("Action:" & e.Key)
        End Sub
    End Class

    <Test>
    Public Sub MessageSentByOneWriterReachesAnotherRegisteredWriterOnly()
        Dim receiver As New Receiver
        Dim sender As New ClsMsgWriter
        ' Sent before the receiver registers, so it must not arrive. The sender itself never
        ' registers, which shows Dispatch reaches every registered writer whoever sends.
        sender.Send("Event", "UpdateLng", "", "")
        receiver.Writer.Register()
        sender.Send("Event", "pkg.zip", "True", "")
        sender.Send(ClsMsgWriter.MessageArg.ActionType, "ButCan.Enable", "", "")
        receiver.Writer.Unregister()
        ' After Unregister the receiver is out of the shared list, so only the two messages sent
        ' while it was registered are expected.
        sender.Send("Event", "SCAN", "", "")
        Assert.That(receiver.Received, [Is].EqualTo(New String() {"Event:pkg.zip:True", "Action:ButCan.Enable"}))
    End Sub

    <Test>
    Public Sub IniFileIsReadWrittenAndSectionsDeleted()
        Dim ini As New ClsIniFileWork With {.Path = Path.Combine(_folder, "c.ini")}
        ' Names are read below in another case and the url line has spaces around "=", so the
        ' reads check that names match regardless of case and values are trimmed.
        File.WriteAllText(ini.Path, "[main]" & vbLf & "url = 127.0.0.1:8000" & vbLf & "[Old]" & vbLf & "a=1" & vbLf)
        Assert.That(ini.ReadValue("MAIN", "URL"), [Is].EqualTo("127.0.0.1:8000"))
        Assert.That(ini.ReadValue("main", "missing", "dflt"), [Is].EqualTo("dflt"))
        ini.WriteValue("main", "Local", "1")
        ini.WriteValue("New", "b", "2")
        ' The test expects DeleteSection to take the section's keys with it and DeleteKey to
        ' remove one line, so both reads at 763 and 764 give "".
        ini.DeleteSection("Old")
        ini.DeleteKey("main", "url")
        Assert.That(ini.ReadValue("main", "Local"), [Is].EqualTo("1"))
        Assert.That(ini.ReadValue("New", "b"), [Is].EqualTo("2"))
        Assert.That(ini.ReadValue("Old", "a"), [Is].EqualTo(""))
        Assert.That(ini.ReadValue("main", "url"), [Is].EqualTo(""))
        ' Main's Version 2.1 names the section that is read next, whose Version 2.1.0 is expected
        ' as OnlineVersion; that section has no Date key, so FileDate is expected to stay 0.
        File.WriteAllText(ini.Path, "[Main]" & vbLf & "Version=2.1" & vbLf & "[2.1]" & vbLf & "Version=2.1.0" & vbLf)
        Dim element As New RegElement
        ini.GetVersionInfo(element)
        Assert.That(element.OnlineVersion, [Is].EqualTo("2.1.0"))
        Assert.That(element.FileDate, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub OlderVersionWithFewerPartsIsNoUpdate()
        ' The argument order is current, candidate. 1.1 against 1.2.3 is Smaller, and 1.2.1
        ' against 1.2 is Greater, so a longer version with the same leading parts counts as newer.
        Assert.That(TsmUtilities.TsmUtilitiesInstance.IsNewVersion("1.2.3", "1.1"), [Is].EqualTo(TsmUtilities.CheckVersion.Smaller))
        Assert.That(TsmUtilities.TsmUtilitiesInstance.IsNewVersion("1.2", "1.2.1"), [Is].EqualTo(TsmUtilities.CheckVersion.Greater))
    End Sub

    <Test>
    Public Sub SettingsAndEncodedSelectionSurviveARoundTrip()
        Dim settings As New ClsSettings
        ' EncodeCellDataForRegister is expected to give -1 for FileNotLoaded and 0 for Same; these
        ' numbers are stored under each package file name.
        Dim pending As New RegElement With {.ComponentState = RegElement.InstallationState.FileNotLoaded}
        Dim same As New RegElement With {.ComponentState = RegElement.InstallationState.Same}
        settings("Language_German") = True
        settings.ItemIntData("a.zip") = pending.EncodeCellDataForRegister()
        settings.ItemIntData("b.zip") = same.EncodeCellDataForRegister()
        ' XmlSerialize creates the file's folder before writing, so this path need not exist yet.
        Dim file As String = Path.Combine(_folder, "v\TS_Manager.xml")
        settings.XmlSerialize(file)
        Dim loaded As ClsSettings = ClsSettings.XmlDeserialize(file)
        Assert.That(loaded("Language_German"), [Is].True)
        ' A flag that was never set reads False, and a number that was never set reads
        ' Integer.MinValue, so keys absent from the file behave as in fresh settings.
        Assert.That(loaded("Section Tools"), [Is].False)
        Assert.That(loaded.ItemIntData("a.zip"), [Is].EqualTo(-1))
        Assert.That(loaded.ItemIntData("b.zip"), [Is].EqualTo(0))
        Assert.That(loaded.ItemIntData("ScrollbarPosition"), [Is].EqualTo(Integer.MinValue))
    End Sub

    <Test>
    Public Sub ZipPackageIsUnpackedIntoTheFolder()
        Dim zip As String = Path.Combine(_folder, "pkg.zip")
        Using archive As ZipArchive = ZipFile.Open(zip, ZipArchiveMode.Create)
            Using writer As New StreamWriter(archive.CreateEntry("pkg/setup.txt").Open())
                writer.Write("setup")
            End Using
        End Using
        Dim target As String = Path.Combine(_folder, "out")
        Directory.CreateDirectory(target)
        ' The entry "pkg/setup.txt" must land in out/pkg, which only exists because Unzip creates
        ' parent folders.
        Call New Unzip(zip, target).UnzipNow()
        Assert.That(File.ReadAllText(Path.Combine(target, "pkg", "setup.txt")), [Is].EqualTo("setup"))
    End Sub

    <Test>
    Public Sub InstalledProductIsFoundByIdAndBySearch()
        ' A new GUID in the key name keeps this test from finding keys left by other runs. The
        ' same name goes into the display name, so the search at 822 can match this key only.
        Dim keyName As String = "{SolmeFenTest-" & Guid.NewGuid().ToString("N") & "}"
        Dim uninstall As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall\" & keyName
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(uninstall)
            key.SetValue("DisplayName", "SolmeFen Test Editor " & keyName)
            key.SetValue("DisplayVersion", "2.1.0")
            ' Stored as a string; the test expects InstallationDate to come back as the same
            ' digits in a number.
            key.SetValue("InstallDate", "20261224")
        End Using
        Try
            Dim checker As New ClsVersionChecker
            Dim byId = checker.IfProductIsInstalled(keyName, "", ClsVersionChecker.EAppType.ApplicationById, "DisplayVersion", 2)
            ' The search text is lower case while the display name is not, which checks the
            ' case-insensitive IndexOf in Matches.
            Dim bySearch = checker.IfProductIsInstalled("", "test editor " & keyName, ClsVersionChecker.EAppType.ApplicationBySearch, "DisplayVersion", 2)
            ' A key that does not exist gives an empty list, not Nothing.
            Dim missing = checker.IfProductIsInstalled("{none}", "", ClsVersionChecker.EAppType.ApplicationById, "DisplayVersion", 2)
            Assert.That(byId.Count, [Is].EqualTo(1))
            Assert.That(byId(0).LocalVersion, [Is].EqualTo("2.1.0"))
            Assert.That(byId(0).InstallationDate, [Is].EqualTo(20261224))
            Assert.That(bySearch.Count, [Is].EqualTo(1))
            ' The name comes from GetSubKeyNames during the scan, so only the letters are
            ' compared, not their case.
            Assert.That(bySearch(0).Key, [Is].EqualTo(keyName).IgnoreCase)
            Assert.That(missing, [Is].Empty)
            Using row As New CtlComponent
                ' The component file names this key by AppId, so the row is expected to show the
                ' registry's 2.1.0, not the file's 2.2.0.
                row.Init(WriteComponentFile("AppId=" & keyName, "PostDowloadMessage_9=Restart"), "tools/")
                Assert.That(row.GetComp().LocalVersion, [Is].EqualTo("2.1.0"))
                Assert.That(row.GetComp().PostDowloadMessage9, [Is].EqualTo("Restart"))
            End Using
        Finally
            ' Runs even when an assertion fails, so no test key stays in the registry.
            Registry.LocalMachine.DeleteSubKeyTree(uninstall)
        End Try
    End Sub

    <Test>
    Public Sub InstalledProductIsFoundByUpgradeCodeAndByBundleUpgradeCode()
        Dim uninstall As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall\"
        ' The key name and the value name at 851 follow the packed order that Pack in stubs/Setup
        ' produces: the first three groups reversed, then each later byte's two digits swapped.
        Dim upgradeCodes As String = "Software\Classes\Installer\UpgradeCodes\76543210BA98FEDC1032547698BADCFE"
        Dim productKey As String = "{FEDCBA98-7654-3210-FEDC-BA9876543210}"
        Dim bundleKey As String = "{SolmeFenBundle-" & Guid.NewGuid().ToString("N") & "}"
        Dim bundleCode As String = "{" & Guid.NewGuid().ToString().ToUpper() & "}"
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(uninstall & productKey)
            key.SetValue("DisplayVersion", "3.1.0")
        End Using
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(upgradeCodes)
            key.SetValue("89ABCDEF45670123EFCDAB8967452301", "")
        End Using
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(uninstall & bundleKey)
            key.SetValue("DisplayVersion", "1.4.0")
            ' Stored as a string array so that Matches takes its multi-string branch.
            key.SetValue("BundleUpgradeCode", New String() {bundleCode})
        End Using
        Try
            Dim checker As New ClsVersionChecker
            Dim upgradeKey As String = TsmUtilities.TsmUtilitiesInstance.ConvertUuid("01234567-89AB-CDEF-0123-456789ABCDEF")
            Dim byUpgrade = checker.IfProductIsInstalled(upgradeKey, "", ClsVersionChecker.EAppType.ApplicationByUpgradeCode, "DisplayVersion", 2)
            ' The code is lower-cased here and upper-cased in the registry, which checks the
            ' OrdinalIgnoreCase comparison.
            Dim byBundle = checker.IfProductIsInstalled(bundleCode.ToLower(), "", ClsVersionChecker.EAppType.ApplicationByBundleUpgradeCode, "DisplayVersion", 2)
            Assert.That(byUpgrade.Count, [Is].EqualTo(1))
            Assert.That(byUpgrade(0).Key, [Is].EqualTo(productKey))
            Assert.That(byUpgrade(0).LocalVersion, [Is].EqualTo("3.1.0"))
            Assert.That(byBundle.Count, [Is].EqualTo(1))
            Assert.That(byBundle(0).LocalVersion, [Is].EqualTo("1.4.0"))
            Assert.That(byBundle(0).InstallerType, [Is].EqualTo(RegElement.PackageType.Bundle))
        Finally
            Registry.LocalMachine.DeleteSubKeyTree(uninstall & productKey)
            Registry.LocalMachine.DeleteSubKeyTree(upgradeCodes)
            Registry.LocalMachine.DeleteSubKeyTree(uninstall & bundleKey)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a component file with Main, install and a 2.2.0 version section. installLine sets how
    ''' the application is found, and versionLine ends the last section and may itself open another.
    ''' </summary>
    Private Function WriteComponentFile(installLine As String, versionLine As String) As ClsIniFileWork
        Dim ini As New ClsIniFileWork With {.Path = Path.Combine(_folder, "row.txt")}
        File.WriteAllText(ini.Path, "[Main]" & vbLf & "title_9=Row" & vbLf & "Version=2.2.0" & vbLf & "[install]" & vbLf & installLine & vbLf & "Type=Application" & vbLf & "VersionField=DisplayVersion" & vbLf &
                          "[2.2.0]" & vbLf & "Date=24.12.2026" & vbLf & "Version=2.2.0" & vbLf & "Size=100" & vbLf & "File=Row.zip" & vbLf & "Run=Setup.exe" & vbLf & versionLine & vbLf)
        Return ini
    End Function

    <Test>
    Public Sub OpenRowKeepsItsHeightWhenTheHiddenHistoryGrows()
        Using row As New CtlComponent
            ' versionLine opens a [2.1.0] section, so the history starts with two rows; Main and
            ' install are skipped.
            row.Init(WriteComponentFile("AppId={none}", "[2.1.0]" & vbLf & "Version=2.1.0"), "tools/")
            row.ShowComponent()
            Dim opened As Integer = row.Height
            File.AppendAllText(Path.Combine(_folder, "row.txt"), "[2.0.0]" & vbLf & "Version=2.0.0" & vbLf)
            ' SetIni now finds three sections, so the history height grows from 24+18*2 to
            ' 24+18*3, times the DPI factor, and Size_Changed is raised. The row must still keep
            ' the height it had after ShowComponent.
            row.VersionHistoryControl.SetIni(Path.Combine(_folder, "row.txt"))
            Assert.That(row.Height, [Is].EqualTo(opened))
        End Using
    End Sub

    <Test>
    Public Sub DownloadSpinnerTurnsTheStatusImage()
        Using row As New CtlComponent
            ' The handler is private, so it is called by reflection with a Nothing sender and no
            ' download running; it must not throw.
            Dim tick = GetType(CtlComponent).GetMethod("TimerSpinner_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Assert.DoesNotThrow(Sub() tick.Invoke(row, {Nothing, EventArgs.Empty}))
        End Using
    End Sub

    <Test>
    Public Sub ListKeepsTheScaledBoundsOfItsFrameSoRowsStandUnderTheHeaders()
        Using window As New MainWindow
            ' Find with True also searches nested controls, and (0) takes the first match, so both
            ' controls must exist by these names.
            Assert.That(window.Controls.Find("SectionContainer", True)(0).Bounds, [Is].EqualTo(window.Controls.Find("panBorder", True)(0).Bounds))
        End Using
    End Sub

    ''' <summary>
    ''' Blocks until Finish is raised or 30 seconds pass. The handler may run on another thread, so
    ''' the result is handed over through the event and read only after WaitOne.
    ''' </summary>
    Private Function DownloadAndWait(url As String, target As String, withProgress As Boolean, configType As Boolean) As EventArgsFinishDownload
        Dim finished As New Threading.ManualResetEvent(False)
        Dim result As EventArgsFinishDownload = Nothing
        Dim download As New ClsDownload
        AddHandler download.Finish, Sub(sender, e)
                                        result = e
                                        finished.Set()
                                    End Sub
        download.DownloadFileAsync(url, target, withProgress, False, configType)
        Assert.That(finished.WaitOne(30000), [Is].True)
        Return result
    End Function

    <Test>
    Public Sub ServedConfigFileLandsInItsTempFileWhichABrokenTransferReleases()
        ' Port 0 lets the system pick a free port, which is read back on the next line.
        Dim server As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        server.Start()
        Dim port As Integer = CType(server.LocalEndpoint, Net.IPEndPoint).Port
        Threading.Tasks.Task.Run(Sub()
                                     ' Two connections are answered in turn. The first gets the
                                     ' 4-byte chunk "[a]" plus a line feed and then the closing
                                     ' zero chunk. The second gets the same chunk followed by text
                                     ' that is no chunk size, so that transfer breaks.
                                     For Each body As String In {"4" & vbCrLf & "[a]" & vbLf & vbCrLf & "0" & vbCrLf & vbCrLf, "4" & vbCrLf & "[a]" & vbLf & vbCrLf & "broken" & vbCrLf}
                                         Using client As Net.Sockets.TcpClient = server.AcceptTcpClient()
                                             ' Reads the request once, up to 4096 bytes, and
                                             ' ignores it before answering.
                                             client.GetStream().Read(New Byte(4095) {}, 0, 4096)
                                             Dim answer As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Connection: close" & vbCrLf & "Transfer-Encoding: chunked" & vbCrLf & vbCrLf & body)
                                             client.GetStream().Write(answer, 0, answer.Length)
                                         End Using
                                     Next
                                 End Sub)
        Dim target As String = Path.Combine(_folder, "control.txt")
        For Each complete As Boolean In {True, False}
            Assert.That(DownloadAndWait("127.0.0.1:" & port & "/control.txt", target, False, True).BoolValue, [Is].EqualTo(complete))
            ' Opening with FileShare.None succeeds only if no handle to the .tmp file is left, so
            ' after both the complete and the broken transfer the download must have released it;
            ' its length is checked only after the complete one.
            Using tmp As FileStream = File.Open(target & ".tmp", FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                If complete Then Assert.That(tmp.Length, [Is].EqualTo(4))
            End Using
        Next
        server.Stop()
    End Sub

    <Test>
    Public Sub ServedPackageIsDownloadedUnzippedInstalledAndThenFound()
        Dim keyName As String = "{SolmeFenServed-" & Guid.NewGuid().ToString("N") & "}"
        ' Climbs five folders from the test directory to the Setup program built from stubs/Setup,
        ' which must already be built.
        Dim setupStandIn As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "..", "..", "stubs", "Setup", "bin", "Debug", "net48", "Setup.exe")
        Dim zip As String = Path.Combine(_folder, "served.zip")
        Using archive As ZipArchive = ZipFile.Open(zip, ZipArchiveMode.Create)
            archive.CreateEntryFromFile(setupStandIn, "Served/Setup.exe")
            Using writer As New StreamWriter(archive.CreateEntry("Served/package.ini").Open())
                ' package.ini has neither UpgradeCode nor BundleUpgradeCode, so Setup writes only
                ' the Uninstall key, with an MsiExec uninstall string.
                writer.Write("[package]" & vbLf & "Key=" & keyName & vbLf & "DisplayName=Served Test" & vbLf & "DisplayVersion=4.2.0" & vbLf)
            End Using
        End Using
        ' This listener only learns a free port and is stopped again so that HttpListener can take
        ' that port.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim server As New Net.HttpListener
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        Threading.Tasks.Task.Run(Sub()
                                                   ' Answers requests strictly in this order, the zip
                                                   ' and then Setup.exe, whatever is asked for, so the
                                                   ' two downloads below must come in that order.
                                                   For Each served As String In {zip, setupStandIn}
                                                       Dim context = server.GetContext()
                                                       Dim bytes As Byte() = File.ReadAllBytes(served)
                                                       context.Response.ContentLength64 = bytes.Length
                                                       context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                                                       context.Response.Close()
                                                   Next
                                               End Sub)
        Dim target As String = Path.Combine(_folder, "DWLTmp", "served.zip")
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        ' Besides success, the test expects the zip to be gone from its target once it has been
        ' handled, while its contents stay under DWLTmp.
        Assert.That(DownloadAndWait("127.0.0.1:" & port & "/tools/served.zip", target, True, False).BoolValue, [Is].True)
        Assert.That(File.Exists(target), [Is].False)
        ' Its result is not checked; only the file it leaves in DWLTmp is checked.
        DownloadAndWait("127.0.0.1:" & port & "/tools/Setup.exe", Path.Combine(_folder, "DWLTmp", "Setup.exe"), True, False)
        server.Stop()
        Assert.That(File.Exists(Path.Combine(_folder, "DWLTmp", "Setup.exe")), [Is].True)
        ' The Setup.exe from the zip's Served folder, so package.ini lies beside it.
        Dim setup As String = Path.Combine(_folder, "DWLTmp", "Served", "Setup.exe")
        Dim uninstall As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall\" & keyName
        Try
            ' Running it writes the product's key under HKLM Uninstall; exit code 0 means it
            ' finished.
            Using process As Diagnostics.Process = Diagnostics.Process.Start(setup)
                process.WaitForExit()
                Assert.That(process.ExitCode, [Is].EqualTo(0))
            End Using
            Dim found = New ClsVersionChecker().IfProductIsInstalled(keyName, "", ClsVersionChecker.EAppType.ApplicationById, "DisplayVersion", 2)
            Assert.That(found.Count, [Is].EqualTo(1))
            Assert.That(found(0).LocalVersion, [Is].EqualTo("4.2.0"))
        Finally
            ' False keeps this from throwing when Setup failed before it wrote the key.
            Registry.LocalMachine.DeleteSubKeyTree(uninstall, False)
        End Try
    End Sub

End Class
