' Shared singleton helper, reached through TsmUtilitiesInstance, that holds application-wide flags
' and paths and supplies file, registry, text and conversion routines. Localized strings are read
' from an INI file chosen by Lcid. Installed programs are found by scanning the machine-wide
' Uninstall registry key, either into InstalledVersionTextDictionary (display name to subkey
' names) or into three cached RegElement lists. UpdateInstalledVersionRegElementList must fill
' those lists before GetInstalledVersionRegElementList returns anything but empty lists. The
' version values read there are decoded into dotted strings that IsNewVersion can compare.
' Directory copy and move recurse through OperationDirectory, and the wrapper methods at the end
' catch and log every exception rather than passing it on.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports log4net
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.Win32

Public Class TsmUtilities

#Region "Consts"

    Private Shared ReadOnly Log As ILog = LogManager.GetLogger(GetType(CtlTitel))

#End Region

#Region "Enums"

    ''' <summary>
    ''' Backing field for the lazily created instance; the constructor is private, so
    ''' TsmUtilitiesInstance is the only way to get an object.
    ''' </summary>
    Private Shared _singleTsmUtilitiesInstance As TsmUtilities

    ''' <summary>
    ''' Result of IsNewVersion, describing the new version relative to the current one; ErrorInCheck
    ''' is returned only when either string is blank.
    ''' </summary>
    Public Enum CheckVersion

        Smaller = 0

        Equal = 1

        Greater = 2

        ErrorInCheck = 3

    End Enum


    ''' <summary>
    ''' Selects whether OperationDirectory also removes each copied subfolder from the source.
    ''' </summary>
    Public Enum Method

        Copy = 0

        Move = 1

    End Enum

    Public Enum GenerateJobFileEnum

        NoGeneration = 0

        OneJobPerComponent = 1

    End Enum

#End Region

#Region "Private Variables"

    ''' <summary>
    ''' Cache for GetApplicationArchivePath; an empty string means the path has not been built yet.
    ''' </summary>
    Private _bufferedApplicationArchivePath As String = ""

    Private _applicationDataPath As String

    ''' <summary>
    ''' Cached scan results, one list per version encoding, replaced as a whole by
    ''' UpdateInstalledVersionRegElementList and handed out by GetInstalledVersionRegElementList;
    ''' they stay empty until the first update.
    ''' </summary>
    Private _installedVersionRegElementListVersion2Points As New List(Of RegElement)()
    Private _installedVersionRegElementListVersion3Points As New List(Of RegElement)()
    Private _installedVersionRegElementListDisplayVersion As New List(Of RegElement)()

#End Region

#Region "Private shared Methods"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Creates the single instance on first access and returns the same object afterwards, so the
    ''' DPI measurement in the constructor runs once.
    ''' </summary>
    Public Shared ReadOnly Property TsmUtilitiesInstance As TsmUtilities
        Get
            If _singleTsmUtilitiesInstance Is Nothing Then
                _singleTsmUtilitiesInstance = New TsmUtilities()
            End If
            Return _singleTsmUtilitiesInstance
        End Get
    End Property

#Region "Public variables"

    Public Property MySettings As ClsSettings = New ClsSettings()

    ''' <summary>
    ''' Path of TS_Manager.xml inside a folder named after the product version under
    ''' ApplicationDataPath, set once in the constructor.
    ''' </summary>
    Public ReadOnly Property MyWizXml As String

    'SwShownormal = Normalform of Processwindow 
    Public ReadOnly Property SwShownormal As Integer = 1

    ''' <summary>
    ''' Values 1, 2 and 3 match the Win32 ShowWindow codes for normal, minimized and maximized
    ''' windows.
    ''' </summary>
    Public ReadOnly Property SwShowminimized As Integer = 2

    Public ReadOnly Property SwShowmaximized As Integer = 3


    'if true, the line for the version is shown in the list
    Public Property ShowVersionHistory As Boolean = False

    ''' <summary>
    ''' GetPathFromUrl appends this after every path segment, so with the empty default the segments
    ''' are joined with nothing between them.
    ''' </summary>
    Public Property SSlashBackSign As String = "" 'if exs, saves a slash (should be /) in Offtext

    Public Property TsmIsRunningInLocalMode As Boolean = False

    Public Property GlobalAbortActive As Boolean = False

    Public Property AskBeforeClosingTsm As Boolean = False

    Public ReadOnly Property SThisApplicationName As String = Application.ProductName

    Public Property NoInternetConnection As Boolean = False

    ''' <summary>
    ''' Set by the constructor from the screen DPI relative to 96.
    ''' </summary>
    Public ReadOnly Property DpiScalingFactor As Double = 1.0

    Public Property DeinstallationIsRunning As Boolean = False

    Public Property InstallationIsRunning As Boolean = False

    Public Property DownloadIsRunning As Boolean = False

    Public Property JobsFileWritingStarted As Boolean = False

    Public Property JobsFile As XmlDocument

    Public Property JobsNode As XmlNode

    Public Property ScanStartPossible As Boolean = True

    Public Property InitialScanFinished As Boolean = False

    Public Property GenerateJobFileState As GenerateJobFileEnum = GenerateJobFileEnum.NoGeneration

    ''' <summary>
    ''' Has a backslash at both ends so it can be placed between a base folder and a file name.
    ''' </summary>
    Public ReadOnly Property JobFilesPath As String = "\jobs_files\"

    ''' <summary>
    ''' Maps each DisplayName in the Uninstall registry key to the names of all subkeys that carry
    ''' it; only UpdateInstalledVersionTextDictionary fills it and it is never cleared, so repeated
    ''' updates only add entries.
    ''' </summary>
    Public Property InstalledVersionTextDictionary As Dictionary(Of String, List(Of String)) =
            New Dictionary(Of String, List(Of String))()

#End Region

#Region "Methods"

    ''' <summary>
    ''' Drops the last component of Application.CommonAppDataPath: InStrRev gives the 1-based
    ''' position of the last backslash, so Substring(0, k - 1) keeps only what comes before it, and
    ''' "C:\X\Y\1.0" yields "C:\X\Y". The field is recomputed on every read.
    ''' </summary>
    Public ReadOnly Property ApplicationDataPath() As String

        Get
            Dim commonAppDataPath As String = Application.CommonAppDataPath
            Dim k As Integer = InStrRev(commonAppDataPath, "\")


            If k >= 1 Then
                _applicationDataPath =
                    commonAppDataPath.Substring(0, k - 1)
            Else
                _applicationDataPath = commonAppDataPath
            End If

            Return _applicationDataPath
        End Get
    End Property

    Public ReadOnly Property ConfigFilesPath As String
        Get
            ' Config folder directly under ApplicationDataPath, so unlike MyWizXml it does not
            ' depend on the product version.
            Return ApplicationDataPath & "\Config"
        End Get
    End Property

#End Region

#End Region

#Region "Private Methods"

#End Region

#Region "Constructor"

    Private Sub New()

        ' A throwaway form supplies a Graphics object for the display DPI; 96 DPI is the unscaled
        ' baseline, so 144 DPI gives a factor of 1.5.
        Using form As New Form()
            Dim g As Graphics = form.CreateGraphics()
            _DpiScalingFactor = g.DpiX / 96
            g.Dispose()
        End Using

        Log.Debug("dpiScalingFactor = " & DpiScalingFactor.ToString())
        MyWizXml = ApplicationDataPath & "\" & Application.ProductVersion & "\TS_Manager.xml"


    End Sub

#End Region

    ''' <summary>
    ''' Language code used by the one-argument GetText; 7 selects the German file, 9 and every other
    ''' value the English one.
    ''' </summary>
    Public Property Lcid As Integer = 9

    Public ReadOnly Property MaxRetries As Integer = 1 'should be >0, not more than 10
    Public Property UrlOfControlTxt As String = ""

    Public Function GetText(sObjName As String) As String
        Return GetText(sObjName, Lcid)
    End Function


    ''' <summary>
    ''' Reads key sObjName from section Data of LNG_DE.ini (iLcid 7) or LNG_EN.ini (any other value)
    ''' next to the executable, through the Win32 GetPrivateProfileString call. A missing key comes
    ''' back as "%_" &amp; sObjName &amp; "_%", a missing file as "$_$", and any exception returns
    ''' the key name itself, so callers always get a string to display.
    ''' </summary>
    Public Function GetText(sObjName As String, iLcid As Integer) As String

        Dim sBuffer As String
        Dim sPath As String
        Dim iChanges As Integer
        Dim iLngFile As Integer = 2048

        Try
            Select Case iLcid

                Case 7 'German
                    sPath = Application.StartupPath & "\LNG_DE.ini"

                Case 9 'English
                    sPath = Application.StartupPath & "\LNG_EN.ini"

                Case Else
                    sPath = Application.StartupPath & "\LNG_EN.ini"

            End Select

            If Not File.Exists(sPath) Then
                Return "$_$" 'Language File not found
            Else
                ' GetPrivateProfileString fills a caller-supplied buffer and returns the number of
                ' characters written, so the string is pre-sized to 2048 spaces and cut back with
                ' Left; longer values are truncated to fit.
                sBuffer = Space(iLngFile)

                iChanges = NativeMethods.GetPrivateProfileString("Data", sObjName, "%_" & sObjName & "_%", sBuffer, iLngFile, sPath)
                Return Left(sBuffer, iChanges)
            End If
        Catch ex As Exception
            Log.Warn("Text '" & sObjName & "' not found.")
            Log.Warn(ex.ToString())
            Return sObjName
        End Try

    End Function

    ''' <summary>
    ''' Builds, creates and caches a folder two levels below the parent of the common documents
    ''' folder. MkDirTsm only logs failures, so the path is cached and returned even if the folders
    ''' could not be created.
    ''' </summary>
    Public Function GetApplicationArchivePath() As String

        If _bufferedApplicationArchivePath<>"" Then Return _bufferedApplicationArchivePath
        Dim sCommonDocumentsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
        ' Mono has no common documents folder; one under the common application data stands in.
        If sCommonDocumentsPath = "" Then sCommonDocumentsPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Documents")
        Dim cdi As New DirectoryInfo(sCommonDocumentsPath)
        Dim sRootPath As String = cdi.Parent.FullName
        If Not Directory.Exists(sRootPath & "\Brarivik") Then
            MkDirTsm(sRootPath & "\Brarivik")
        End If
        If Not Directory.Exists(sRootPath & "\Brarivik\swc_archive") Then
            MkDirTsm(sRootPath & "\Brarivik\swc_archive")
        End If
        _bufferedApplicationArchivePath = sRootPath & "\Brarivik\swc_archive"
        Return _bufferedApplicationArchivePath
    End Function

    ''' <summary>
    ''' Copies the tree recursively; with override False, files already present at the destination
    ''' are left as they are.
    ''' </summary>
    Public Sub CopyDirectory(ByVal directorySource As String,
                             ByVal directoryDestination As String,
                             Optional ByVal override As Boolean = False)

        Call OperationDirectory(Method.Copy, directorySource, directoryDestination, override)

    End Sub

    ''' <summary>
    ''' Copies the whole tree with Method.Move, which also removes each subfolder after its copy,
    ''' then deletes what remains of the source, including its top-level files. A missing source is
    ''' silently ignored.
    ''' </summary>
    Public Sub MoveDirectory(ByVal directorySource As String,
                             ByVal directoryDestination As String,
                             Optional ByVal override As Boolean = False)

        If Directory.Exists(directorySource) = False Then

            Exit Sub

        End If

        Call OperationDirectory(Method.Move, directorySource, directoryDestination, override)
        DeleteDirectory(directorySource)

    End Sub

    ''' <summary>
    ''' Recursive worker: subfolders are handled depth first before the files of the current folder,
    ''' and the destination folder is created on demand. Files are always copied, never moved,
    ''' whatever the method. Errors from File.Copy or the directory calls are not caught and reach
    ''' the caller.
    ''' </summary>
    Private Sub OperationDirectory(ByVal operationMethod As Method,
                                   ByVal directorySource As String,
                                   ByVal directoryDestination As String,
                                   Optional ByVal override As Boolean = False)

        If Directory.Exists(directorySource) = False Then

            Exit Sub

        End If

        ' Trailing backslashes are removed because child paths are built by appending a backslash
        ' and a name; without this, "C:\a\" would produce "C:\a\\b".
        If directorySource.EndsWith("\") Then
            directorySource = directorySource.Substring(0, directorySource.Length - 1)
        End If

        If directoryDestination.EndsWith("\") Then
            directoryDestination = directoryDestination.Substring(0, directoryDestination.Length - 1)
        End If

        Dim directories As String() = Directory.GetDirectories(directorySource)

        If Directory.Exists(directoryDestination) = False Then

            Directory.CreateDirectory(directoryDestination)

        End If

        Dim name As String

        For Each folder As String In directories
            ' The subfolder's own name, used to mirror it under the destination.
            name = Path.GetFileName(folder)

            Call OperationDirectory(operationMethod:=operationMethod,
                                    directorySource:=directorySource & "\" & name,
                                    directoryDestination:=directoryDestination & "\" & name, override:=override)

            ' For a move, the subfolder is deleted right after its contents were copied, before
            ' the next sibling is processed.
            If operationMethod = Method.Move Then

                DeleteDirectory(directorySource & "\" & name)

            End If

        Next

        Dim files As String() = Directory.GetFiles(directorySource)
        Dim sFileDestination As String

        For Each sourceFile As String In files

            ' "C:\src\f.txt" lands at directoryDestination & "\f.txt".
            sFileDestination = directoryDestination & "\" & Path.GetFileName(sourceFile)

            ' With override True, existing targets are overwritten; otherwise they are skipped, so
            ' File.Copy is never asked to overwrite and cannot fail for that reason.
            If override Then
                File.Copy(sourceFile, sFileDestination, override)
            Else
                If File.Exists(sFileDestination) = False Then
                    File.Copy(sourceFile, sFileDestination, override)
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' True when the folder holds at least one file or subfolder; an empty folder gives False.
    ''' </summary>
    Public Function HasDirectoryEntries(ByVal directory As DirectoryInfo) As Boolean

        Dim bHasDirEntries As Boolean = False

        If directory.GetFiles("*.*").Length > 0 Then bHasDirEntries = True

        If directory.GetDirectories("*").Length > 0 Then bHasDirEntries = True

        Return bHasDirEntries
    End Function

    ''' <summary>
    ''' Joins every "/"-separated segment of sUrl except the last, each followed by SSlashBackSign.
    ''' With SSlashBackSign "\", "a/b/c.zip" yields "a\b\": Firstitem removes "a", then "b", and
    ''' once the remainder "c.zip" has no slash the loop ends without taking it. A value without any
    ''' slash is returned whole plus the separator, and an empty value gives an empty string.
    ''' </summary>
    Public Function GetPathFromUrl(ByVal sUrl As String) As String

        Dim sPath As String
        Dim sHelp As String

        sHelp = sUrl
        sPath = ""

        Do While sHelp <> ""

            sPath = sPath & Firstitem(sHelp, "/").ToString & SSlashBackSign
            If InStr(sHelp, "/", CompareMethod.Text) = 0 Then sHelp = ""
        Loop

        Return sPath

    End Function

    ''' <summary>
    ''' Returns the text before the first occurrence of separator and, because givenString is ByRef,
    ''' removes that text and the separator from the caller's variable; without a separator the
    ''' whole string is returned and the variable is emptied. No return type is declared, so the
    ''' result is an Object and callers convert it with ToString.
    ''' </summary>
    Public Function Firstitem(ByRef givenString As String, separator As String)

        Dim sepLength = Len(separator)
        Dim point As Integer

        point = InStr(givenString, separator)

        If point <= 0 Then

            Firstitem = givenString
            givenString = ""

        Else

            Firstitem = Left(givenString, point - 1)
            givenString = Mid(givenString, point + sepLength)

        End If

    End Function


    ''' <summary>
    ''' Splits lstr on dots and joins the three parts in reverse order, so "12.34.56" gives
    ''' "563412". An empty string, or one whose leading numeric value is 0, returns "0".
    ''' </summary>
    Public Function ConvertDateFormFileToLong(ByVal lstr As String) As String

        Dim sHelp As String
        Dim syear, smonth, sday As String
        sHelp = lstr
        If lstr = "" Or Val(lstr) = 0 Then
            Return ("0")
        End If
        syear = (Firstitem(sHelp, ".")).ToString
        smonth = (Firstitem(sHelp, ".")).ToString
        sday = sHelp
        Return (sday & smonth & syear)


    End Function

    ''' <summary>
    ''' Left-pads the year to four digits and the month and day to two, then concatenates them:
    ''' ("7", "3", "9") gives "00070309". Longer inputs are cut to their rightmost digits, so a
    ''' month of "123" becomes "23".
    ''' </summary>
    Public Function ConvertDateToLong(ByVal sYear As String, ByVal sMonth As String, ByVal sDay As String) _
        As String

        If sYear.Length <> 4 Then sYear = Microsoft.VisualBasic.Right("0000" & sYear, 4)
        If sMonth.Length <> 2 Then sMonth = Microsoft.VisualBasic.Right("00" & sMonth, 2)
        If sDay.Length <> 2 Then sDay = Microsoft.VisualBasic.Right("00" & sDay, 2)

        Return (sYear & sMonth & sDay)

    End Function

    ''' <summary>
    ''' Reverses ConvertDateToLong for an eight-digit value: 12345678 gives "78.56.1234". The first
    ''' four, next two and last two digits are taken as year, month and day, so values with other
    ''' digit counts give overlapping or short parts.
    ''' </summary>
    Public Function ConvertDateFormLongToString(ByVal longValue As Long) As String

        Dim sHelp As String
        Dim syear, smonth, sday As String
        sHelp = longValue.ToString
        syear = Microsoft.VisualBasic.Left(sHelp, 4)
        smonth = Mid(sHelp, 5, 2)
        sday = Microsoft.VisualBasic.Right(sHelp, 2)
        Return (sday & "." & smonth & "." & syear)

    End Function

    ''' <summary>
    ''' Splits a packed integer into major (top byte), minor (next byte) and build (low 16 bits):
    ''' 16908291 (hex 01020003) gives "1.2.3". Each masked value is an exact multiple of its
    ''' divisor, so the Double division prints without decimals.
    ''' </summary>
    Public Function DecodeVersionNumber2(ByVal lStr As Long) As String

        Dim sVersion, sHelp As String

        sVersion = ((lStr And -16777216) / 16777216).ToString & "."

        sHelp = ((lStr And 16711680) / 65536).ToString
        sVersion = sVersion & sHelp & "."

        sHelp = (lStr And 65535).ToString
        sVersion = sVersion & sHelp

        Return (sVersion)

    End Function

    Public Function DecodeVersionNumber3(ByVal lStr As Long) As String

        Dim sVersion, sHelp As String

        sVersion = ((lStr And -16777216) / 16777216).ToString & "."

        sHelp = ((lStr And 16711680) / 65536).ToString
        sVersion = sVersion & sHelp & "."

        sHelp = ((lStr And 65280) / 256).ToString
        sVersion = sVersion & sHelp & "."

        sHelp = (lStr And 255).ToString
        sVersion = sVersion & sHelp

        Return (sVersion)

    End Function

    ''' <summary>
    ''' Returns the text after the last slash, so "a/b/c.zip" gives "c.zip"; without a slash the
    ''' whole string comes back.
    ''' </summary>
    Public Function GetNameFromUrl(ByVal url As String) As String

        Dim k As Integer

        k = InStrRev(url, "/")
        If k = 0 Then Return (url)

        Return (Mid(url, (k + 1)))

    End Function

    ''' <summary>
    ''' Compares sNew against sCurrent part by part after splitting on dots; Greater means sNew is
    ''' higher. Each part is read with Val, so "10" beats "9" numerically and a non-numeric part
    ''' counts as 0. Strings with different part counts are compared over the parts both have; if
    ''' these are equal, the one with more parts is higher, so new "1.2" against current "1.2.0" is
    ''' Smaller. For current "1.4.2", new "1.4.10" gives Greater at the third part, while new
    ''' "1.3.9" gives Smaller at the second.
    ''' </summary>
    Public Function IsNewVersion(ByVal sCurrent As String, ByVal sNew As String) As CheckVersion

        Dim iUBound As Integer

        If Trim(sCurrent) = "" Or Trim(sNew) = "" Then Return CheckVersion.ErrorInCheck 'corrupt
        Dim sOldVersion() As String = Split(sCurrent, ".")
        Dim sNewVersion() As String = Split(sNew, ".")
        iUBound = Math.Min(UBound(sOldVersion), UBound(sNewVersion))

        ' Start compare from left to right
        IsNewVersion = CheckVersion.Equal

        ' The first differing part decides; equal parts move on to the next, and if none differ
        ' the Equal set above is returned.
        For i As Integer = 0 To iUBound
            If Val(sNewVersion(i)) - Val(sOldVersion(i)) < 0 Then
                Return CheckVersion.Smaller
            ElseIf Val(sNewVersion(i)) - Val(sOldVersion(i)) = 0
                'same,nothing
            ElseIf (Val(sNewVersion(i)) - Val(sOldVersion(i)) > 0)
                Return CheckVersion.Greater
            End If
        Next

        If IsNewVersion = CheckVersion.Equal Then
            'still no difference found but maybe also compare version like 1.2 vs 1.1.2
            If UBound(sNewVersion) <> UBound(sOldVersion) Then
                If UBound(sOldVersion) > UBound(sNewVersion) Then Return CheckVersion.Smaller
                If UBound(sOldVersion) < UBound(sNewVersion) Then Return CheckVersion.Greater
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the named value as a string, or sDefault when it is missing. A value of another
    ''' registry type, such as a DWORD, fails the DirectCast; the error is logged and sDefault is
    ''' returned as well.
    ''' </summary>
    Public Function GetStringRegValue(ByVal oReg As RegistryKey, sName As String, sDefault As String) As String

        Dim sVal As String = sDefault

        Try

            sVal = DirectCast(oReg.GetValue(sName, sDefault), String)

        Catch ex As Exception
            Log.Warn(ex.ToString())
            Log.Warn("oReg = " & oReg.ToString() & ", sName = " & sName & ", sDefault = " & sDefault)
            sVal = sDefault
        End Try

        Return sVal

    End Function

    ''' <summary>
    ''' Accepts QWORD (Long), DWORD (Integer) and numeric string values; a missing value returns
    ''' nDefault, which GetValue hands back boxed as Long. Other types, such as binary data, leave
    ''' nDefault in place. A string that is not a valid Int32 number is logged and also gives
    ''' nDefault.
    ''' </summary>
    Public Function GetLongRegValue(ByVal oReg As RegistryKey, sName As String, nDefault As Long) As Long

        Dim lVal As Long = nDefault

        Try
            Dim obj As Object = oReg.GetValue(sName, nDefault)
            If obj.[GetType]() Is GetType(Long) Then
                lVal = DirectCast(obj, Long)
            ElseIf obj.[GetType]() Is GetType(Int32) Then
                lVal = DirectCast(obj, Integer)
            ElseIf obj.[GetType]() Is GetType(String) Then
                lVal = Convert.ToInt32(DirectCast(oReg.GetValue(sName, nDefault), String))
            End If

        Catch ex As Exception
            Log.Warn(ex.ToString())
            Log.Warn("oReg = " & oReg.ToString() & ", sName = " & sName & ", nDefault = " & nDefault)
            lVal = nDefault
        End Try

        Return lVal

    End Function

    ''' <summary>
    ''' Reorders the 32 hex characters of a GUID: the first 8, next 4 and next 4 are each reversed,
    ''' and the remaining 16 are swapped in adjacent pairs. Given the characters 0 to 9 and a to v,
    ''' the result is 76543210-ba98-fedc-hgji-lknmporqtsvu. Applying it twice restores the original,
    ''' and the hyphen layout flips: hyphenated input returns a plain string, plain input a
    ''' hyphenated one. Only hyphens are removed, so a brace counts as one of the 32 positions.
    ''' </summary>
    Public Function ConvertUuid(ByVal sUuid As String) As String

        Dim sChar(31) As String
        Dim i As Integer
        Dim sReturn As String
        Dim sReg1, sReg2, sReg3, sReg4, sReg5, sRegBuffer As String
        Dim bHasMinusSigns As Boolean = False

        If InStr(1, sUuid, "-") >= 1 Then bHasMinusSigns = True
        sRegBuffer = sUuid
        sRegBuffer = Replace(sRegBuffer, "-", "")

        ' Mid returns an empty string past the end, so a shorter input yields empty entries rather
        ' than an error.
        For i = 0 To 31
            sChar(i) = Mid(sRegBuffer, i + 1, 1)
        Next

        sReg1 = sChar(7) & sChar(6) & sChar(5) & sChar(4) & sChar(3) & sChar(2) & sChar(1) & sChar(0)
        sReg2 = sChar(11) & sChar(10) & sChar(9) & sChar(8)
        sReg3 = sChar(15) & sChar(14) & sChar(13) & sChar(12)
        sReg4 = sChar(17) & sChar(16) & sChar(19) & sChar(18)
        sReg5 = sChar(21) & sChar(20) & sChar(23) & sChar(22) & sChar(25) & sChar(24) & sChar(27) & sChar(26) & sChar(
            29) & sChar(28) & sChar(31) & sChar(30)

        If bHasMinusSigns Then
            sReturn = sReg1 & sReg2 & sReg3 & sReg4 & sReg5
        Else
            sReturn = sReg1 & "-" & sReg2 & "-" & sReg3 & "-" & sReg4 & "-" & sReg5
        End If

        Return sReturn

    End Function

    ''' <summary>
    ''' Deletes the folder and everything in it through DeleteFileSystemInfo; entries that cannot be
    ''' deleted are logged and skipped, so part of the tree may remain.
    ''' </summary>
    Public Sub DeleteDirectory(path As String)
        Dim directoryEntry As FileSystemInfo = New DirectoryInfo(path)
        DeleteFileSystemInfo(directoryEntry)
    End Sub

    ''' <summary>
    ''' Children are deleted first, each in its own Try, so one failure does not stop its siblings;
    ''' the entry itself is then deleted. A folder whose child failed is still not empty, so its own
    ''' Delete fails and is logged too.
    ''' </summary>
    Private Sub DeleteFileSystemInfo(fileSystemInfo As FileSystemInfo)
        Dim directoryInfo = TryCast(fileSystemInfo, DirectoryInfo)
        If directoryInfo IsNot Nothing Then
            For Each childInfo As FileSystemInfo In directoryInfo.GetFileSystemInfos()
                Try
                    DeleteFileSystemInfo(childInfo)
                Catch ex As Exception
                    Log.Error("DeleteFileSystemInfo failed! childInfo: " & childInfo.ToString())
                    Log.Error(ex.ToString())
                End Try

            Next
        End If
        ' Clearing the attributes removes ReadOnly, which would otherwise make Delete throw on
        ' that entry.
        fileSystemInfo.Attributes = FileAttributes.Normal

        Try

            fileSystemInfo.Delete()

        Catch ex As Exception
            Log.Error("fileSystemInfo.Delete() failed! fileSystemInfo: " &
                      fileSystemInfo.ToString())
            Log.Error(ex.ToString())
        End Try


    End Sub

    ''' <summary>
    ''' Above 1048576 bytes (1 MiB) the size is shown in MB, otherwise in KB, both rounded by CInt
    ''' to the nearest whole number with ties going to the even number. So 1572864 bytes gives "2
    ''' MB", 2560 bytes gives "2 KB", and exactly 1048576 gives "1024 KB".
    ''' </summary>
    Public Function FormatFileSize(fileSizeInByte As Long) As String

        Dim sFileSize As String
        If fileSizeInByte > 1048576 Then
            sFileSize = CInt(fileSizeInByte / 1024 / 1024).ToString & " MB"
        Else
            sFileSize = CInt(fileSizeInByte / 1024).ToString & " KB"
        End If

        Return sFileSize

    End Function

    ''' <summary>
    ''' Scans the machine-wide Uninstall key and records, for every subkey with a non-empty
    ''' DisplayName, the subkey name under that display name, so products installed under several
    ''' keys collect several entries. Registry.LocalMachine shows the registry view that matches the
    ''' bitness of the running process.
    ''' </summary>
    Public Sub UpdateInstalledVersionTextDictionary()

        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        Dim oKey As RegistryKey
        Dim sUninstallApp As String
        Dim sRegKey As String = ""

        Try

            oKey =
                Registry.LocalMachine _
                    .OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall")

            ' The subkey names are taken first and the parent key is closed; each subkey is then
            ' opened by its full path.
            Dim subKeyNames As String() = oKey.GetSubKeyNames()
            oKey.Close()

            For Each strKeyName As String In subKeyNames

                oKey =
                    Registry.LocalMachine _
                        .OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\" & strKeyName)

                sRegKey = strKeyName

                sUninstallApp = GetStringRegValue(oKey, "DisplayName", "")

                If sUninstallApp <> "" And sRegKey <> "" Then

                    If InstalledVersionTextDictionary.ContainsKey(sUninstallApp) Then

                        ' Duplicate key names are skipped so that repeated calls do not grow the
                        ' lists.
                        If Not InstalledVersionTextDictionary(sUninstallApp).Contains(sRegKey) Then

                            InstalledVersionTextDictionary(sUninstallApp).Add(sRegKey)

                        End If

                    Else

                        Dim keyList As List(Of String) = New List(Of String)() From {sRegKey}

                        InstalledVersionTextDictionary.Add(sUninstallApp, keyList)

                    End If

                End If

                oKey.Close()

            Next

        Catch ex As Exception

            ' Any exception ends the whole scan; entries added before it remain, and sRegKey names
            ' the subkey that was being read.
            Log.Error("ERROR at Regkey: " & sRegKey)
            Log.Error(ex.ToString())

        End Try

    End Sub


    ''' <summary>
    ''' Returns the cached list for the requested encoding: "Version" with 3 gives the four-part
    ''' decoding, "Version" with any other count the three-part one, and "DisplayVersion" the string
    ''' values. Other field names get a new empty list. The cached list objects themselves are
    ''' returned, so callers share them and can modify the cache.
    ''' </summary>
    Public Function GetInstalledVersionRegElementList(sVersionField As String, nNoOfPoints As Integer) _
        As List(Of RegElement)

        If sVersionField = "Version" Then

            If nNoOfPoints = 3 Then Return _installedVersionRegElementListVersion3Points
            Return _installedVersionRegElementListVersion2Points
        ElseIf sVersionField = "DisplayVersion" Then
            Return _installedVersionRegElementListDisplayVersion

        Else

            Return New List(Of RegElement)()

        End If

    End Function

    ''' <summary>
    ''' Rebuilds all three caches with three separate full scans of the Uninstall key; each list is
    ''' replaced by a new object, so lists obtained earlier keep the old contents.
    ''' </summary>
    Public Sub UpdateInstalledVersionRegElementList()

        _installedVersionRegElementListVersion2Points = GetInstalledVersionRegElementListIntern("Version",
            2)
        _installedVersionRegElementListVersion3Points = GetInstalledVersionRegElementListIntern("Version",
            3)
        _installedVersionRegElementListDisplayVersion = GetInstalledVersionRegElementListIntern(
            "DisplayVersion",
            0)
    End Sub

    ''' <summary>
    ''' Creates one RegElement per Uninstall subkey, including those without a DisplayName, holding
    ''' the key name, display name, decoded version, uninstall command and InstallDate (0 when
    ''' missing). An exception stops the scan, and the entries collected so far are returned.
    ''' </summary>
    Private Function GetInstalledVersionRegElementListIntern(sVersionField As String, nNoOfPoints As Integer) _
        As List(Of RegElement)

        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        Dim oKey As RegistryKey
        Dim sRegKey As String = ""
        Dim element As RegElement
        Dim instVer As New List(Of RegElement)()

        Try

            oKey =
                Registry.LocalMachine _
                    .OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall")


            Dim subKeyNames As String() = oKey.GetSubKeyNames()
            oKey.Close()

            For Each strKeyName As String In subKeyNames

                oKey =
                    Registry.LocalMachine _
                        .OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\" & strKeyName)

                element = New RegElement()

                sRegKey = strKeyName

                element.Key = strKeyName

                element.Name = GetStringRegValue(oKey, "DisplayName", "")

                element.LocalVersion = GetVersion(sVersionField, oKey, nNoOfPoints)

                element.UninstallString = GetStringRegValue(oKey, "UninstallString", "")

                element.InstallationDate = GetLongRegValue(oKey, "InstallDate", 0)

                instVer.Add(element)

                oKey.Close()

            Next

        Catch ex As Exception

            Log.Error("ERROR at Regkey: " & sRegKey)
            Log.Error(ex.ToString())

        End Try

        Return instVer
    End Function

    Public Function GetVersion(sVersionField As String, lmUninstallKey As RegistryKey, nNoOfPoints As Integer) _
        As String
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "+++", Nothing)

        Dim sLocalVersion As String = ""

        Select Case sVersionField
            Case "Version"
                If nNoOfPoints = 3 Then
                    sLocalVersion = DecodeVersionNumber3(GetLongRegValue(lmUninstallKey, "Version", 0))
                Else
                    sLocalVersion = DecodeVersionNumber2(GetLongRegValue(lmUninstallKey, "Version", 0))
                End If
                Exit Select
            Case "DisplayVersion"
                sLocalVersion = GetStringRegValue(lmUninstallKey, "DisplayVersion", "0")
                Exit Select
        End Select

        Return sLocalVersion
    End Function

#Region "Helper for mocking"

    ''' <summary>
    ''' Copies a file with the Visual Basic FileCopy; like the other wrappers below, it catches and
    ''' logs every exception, so the caller continues without learning whether the operation
    ''' succeeded.
    ''' </summary>
    Public Sub FileCopyTsm(source As String, destination As String)

        Try

            FileCopy(source, destination)
        Catch ex As Exception

            Log.Error("FileCopy(" & source & ", " & destination & ") failed!")
            Log.Error(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the file only if it exists, so a missing file is not an error.
    ''' </summary>
    Public Sub KillTsm(destination As String)

        Try

            If File.Exists(destination) Then

                File.Delete(destination)
            End If


        Catch ex As Exception

            Log.Error("Delete(" & destination & ") failed!")
            Log.Error(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Renames or moves a file or folder with the Visual Basic Rename; failures are only logged.
    ''' </summary>
    Public Sub RenameTsm(oldPath As String, newPath As String)

        Try

            Rename(oldPath, newPath)
        Catch ex As Exception

            Log.Error("Rename(" & oldPath & ", '" & newPath & ") failed!")
            Log.Error(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' overwrite is passed on to FileInfo.CopyTo; with False, an existing destination causes an
    ''' exception, which is logged.
    ''' </summary>
    Public Sub FileInfoCopyTo(fileInfo As FileInfo, destination As String, overwrite As Boolean)

        Try

            fileInfo.CopyTo(destination, overwrite)
        Catch ex As Exception

            Log.Error("fileInfo.CopyTo(...) failed!")
            Log.Error("fileInfo = " & fileInfo.ToString() & ", destination = " & destination & ", overwrite = " &
                      overwrite.ToString())
            Log.Error(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Used by GetApplicationArchivePath to create its folders; any failure is logged, not raised.
    ''' </summary>
    Public Sub MkDirTsm(path As String)

        Try

            MkDir(path)
        Catch ex As Exception

            Log.Error("MkDir(" & path & ") failed!")
            Log.Error(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' With recursive False, a non-empty folder cannot be deleted and the resulting exception is
    ''' logged.
    ''' </summary>
    Public Sub DeleteTsm(path As String, recursive As Boolean)

        Try

            System.IO.Directory.Delete(path, recursive)
        Catch ex As Exception

            Log.Error("IO.Directory.Delete((" & path & ", " & recursive.ToString() & ") failed!")
            Log.Error(ex.ToString())
        End Try

    End Sub

#End Region

End Class
