Imports System.IO
Imports System.Net
Imports System.Net.Cache
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading

Public Class ClsDownload
    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance

#Region "EventHandlers"

    ''' <summary>
    '''     Delegate for Progress with progress event handler (progress-%, Stream-Length) 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">Data as EventArgsProgress</param>
    Public Delegate Sub ProgressEventHandler(sender As Object, e As EventArgsProgress)

    ''' <summary>
    '''     Delegate for ProgressInfo event handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">Data as EventArgsString</param>
    Public Delegate Sub ProgressInfoEventHandler(sender As Object, e As EventArgsString)

    ''' <summary>
    '''     Delegate for ProgressText event handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">Data as EventArgsString</param>
    Public Delegate Sub ProgressTextEventHandler(sender As Object, e As EventArgsString)

    ''' <summary>
    '''     Delegate for UnZip with UnZIp event event handler (Zip-process)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">Data as EventArgsInteger</param>
    Public Delegate Sub UnZipEventHandler(sender As Object, e As EventArgsInteger)

    ''' <summary>
    '''     Delegate for Finish event handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">Data as EventArgsFinishDownload</param>
    Public Delegate Sub FinishEventHandler(sender As Object, e As EventArgsFinishDownload)

    ''' <summary>
    '''     FinishEvent - finished opeartions (success, exception, destination, tries)
    ''' </summary>
    Public Event Finish As FinishEventHandler

    ''' <summary>
    '''     ProgressInfo - information to display
    ''' </summary>
    Public Event ProgressInfo As ProgressInfoEventHandler

    ''' <summary>
    '''     ProgressText - Text to display
    '''     Name of zip archive to zip
    ''' </summary>
    Public Event ProgressText As ProgressTextEventHandler

    ''' <summary>
    '''     ProgressEvent - actual progress-number, max for stream
    ''' </summary>
    Public Event Progress As ProgressEventHandler

    ''' <summary>
    '''     UnZip-Event - actual unzip process
    ''' </summary>
    Public Event UnZip As UnZipEventHandler

#End Region

    Private Shared ReadOnly Log As log4net.ILog = log4net.LogManager.GetLogger(GetType(ClsDownload))

    ''' <summary>
    '''     Global event object for sending state changes to main thread.
    ''' </summary>
    Private WithEvents _eGlobalEvent As New ClsMsgWriter

    Private _url As String
    Private _destination As String
    Private _withProgress As Boolean
    Private _dlThread As Thread
    Private _nCnt As Integer = 0

    Private ReadOnly httpProtocol As String = "http"

#Region "Public methods"

    ''' <summary>
    '''     Aborts download Thread immediately and deletes destination file.
    ''' </summary>
    Public Sub Abort()

        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        If _dlThread IsNot Nothing Then
            Try
                'Ist der Thread schon gestartet worden?
                If Not _dlThread.ThreadState = ThreadState.Unstarted Then
                    _dlThread.Join(2000)
                End If
            Catch ex As Exception
                Log.[Error]("dlThread.Join(2000)")
                Log.[Error](ex.ToString())
            End Try
            Try
                _dlThread.Abort()
            Catch ex As Exception
                Log.[Error]("dlThread.Abort() failed")
                Log.[Error](ex.ToString())
            End Try

            Try
                Dim destinationInfo As New FileInfo(_destination & ".tmp")
                If destinationInfo.Exists Then
                    destinationInfo.Delete()
                End If
                If Not _utilities.HasDirectoryEntries(destinationInfo.Directory) Then
                    destinationInfo.Directory.Delete()
                End If
            Catch ex As Exception
                Log.Error("File deleting error")
                Log.[Error](ex.ToString())
            End Try
        End If
    End Sub

    ''' <summary>
    '''     Starts downloading file from Internet to local destination.
    ''' </summary>
    ''' <param name="givenUrl">Address from which file shall be downloaded.</param>
    ''' <param name="givenDestination">Destination where file shall be stored.</param>
    ''' <param name="givenWithProgress">Entries should be fired (progress).</param>
    ''' <param name="onlyUnzip">No download wanted</param>
    ''' <param name="bConfigFile">True for a config file, False for a package</param>
    Public Sub DownloadFileAsync(givenUrl As String, givenDestination As String, givenWithProgress As Boolean,
        onlyUnzip As Boolean, Optional bConfigFile As Boolean = False)

        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        _url = givenUrl
        _destination = givenDestination
        _withProgress = givenWithProgress

        If onlyUnzip Then
            UnZipFile()
            Return
        End If

        Select Case bConfigFile
            Case False
                _dlThread = New Thread(AddressOf DownloadThread)
                _dlThread.Start()
            Case True
                _dlThread = New Thread(AddressOf ConfigDownloadThread)
                _dlThread.Start()
        End Select
    End Sub

    ''' <summary>
    '''     Gets the actual thread state
    ''' </summary>
    ''' <returns>Downloader state:  4, 8, 16 - Download Finished</returns>
    Public Function IsAlive() As Integer
        Dim tState As Integer = _dlThread.ThreadState
        Return tState
    End Function

#End Region

#Region "Private methods"

    ''' <summary>Thread for downloading file from Internet to Hard Drive.</summary>
    ''' <remarks>Is being called from DownloadFileAsync().</remarks>
    Private Sub DownloadThread()

        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim nLast As Long = 0
        Dim myWebRequest As WebRequest
        Dim myWebResponse As WebResponse = Nothing
        Dim myDnStream As Stream = Nothing
        Dim myBoReader As BinaryReader = Nothing
        Dim myFileStream As FileStream = Nothing
        Dim nReadTotal As Long = 0

        Try
            If _utilities.TsmIsRunningInLocalMode Then
                myWebRequest = WebRequest.Create("file://" + _url)
            Else
                'Create request object for downloading file from server
                'See: https://docs.microsoft.com/en-us/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-request-response-with-uri-scheme-ftp
                '     https://docs.microsoft.com/en-us/dotnet/api/system.net.webrequest.create?view=netframework-4.7.1
                myWebRequest = WebRequest.Create(httpProtocol + "://" + _url)
            End If

            'https://docs.microsoft.com/en-us/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-download-files-with-ftprequest
            'Standard: CacheIfAvailable = 1
            Dim myHttpRequestCachePolicy As New HttpRequestCachePolicy(HttpRequestCacheLevel.NoCacheNoStore)
            myWebRequest.CachePolicy = myHttpRequestCachePolicy

            myWebResponse = myWebRequest.GetResponse()
            myDnStream = myWebResponse.GetResponseStream()
            myBoReader = New BinaryReader(myDnStream)

            _utilities.KillTsm(_destination & ".tmp")
            myFileStream = New FileStream(_destination & ".tmp", FileMode.OpenOrCreate)

            Dim nFileLen As Long = myWebResponse.ContentLength
            If _withProgress Then
                RaiseEvent Progress(Me, New EventArgsProgress(0, nFileLen))
            End If

            Application.DoEvents()
            Const nBufferSize As Integer = 100000

            'Read binary data from download stream and write bin data to local stream.
            Dim myByteBuffer As Byte() = myBoReader.ReadBytes(nBufferSize)

            Dim b_continueDownloading As Boolean = True

            While b_continueDownloading And myByteBuffer.Length > 0

                'Do not download if user wants to abort or setup was cancelled because of side effects like netwerk errors
                If _utilities.GlobalAbortActive Or Not b_continueDownloading Then

                    myFileStream.Flush()
                    myFileStream.Close()
                    myFileStream.Dispose()
                    myFileStream = Nothing
                    myBoReader.Close()
                    myBoReader.Dispose()
                    myBoReader = Nothing
                    myDnStream.Close()
                    myDnStream.Dispose()
                    myDnStream = Nothing
                    myWebResponse.Close()
                    myWebResponse = Nothing

                    'Clean-Up
                    Log.Debug("EXIT TASK")

                    b_continueDownloading = False
                    Return
                End If

                myFileStream.Write(myByteBuffer, 0, myByteBuffer.Length)
                nReadTotal += myByteBuffer.Length

                If _withProgress Then
                    If nLast <> myFileStream.Length Then
                        nLast = myFileStream.Length
                        RaiseEvent Progress(Me, New EventArgsProgress(myFileStream.Length, nFileLen))
                    End If
                End If
                myByteBuffer = myBoReader.ReadBytes(nBufferSize)
            End While

            'Close open streams
            myFileStream.Flush()
            myFileStream.Close()
            myFileStream.Dispose()
            myBoReader.Close()
            myBoReader.Dispose()
            myDnStream.Close()
            myDnStream.Dispose()
            myWebResponse.Close()

            _utilities.RenameTsm(_destination & ".tmp", _destination)
            UnZipFile()
        Catch ex As Exception
            Log.Warn("Exception: " & ex.ToString())
            If ex.InnerException IsNot Nothing Then
                Log.Warn("Inner Exception: " & ex.InnerException.ToString())
            End If
            If ex.[GetType]() Is GetType(WebException) Then
                Dim myComEx As WebException = CType(ex, WebException)
                Log.Warn("WebException: " & myComEx.ToString())
                If ex.InnerException IsNot Nothing Then
                    Log.Warn("Inner webException: " & myComEx.InnerException.ToString())
                End If
            End If

            Log.Warn("URL = " & _url & ", Destination = " & _destination & " (Try " & _nCnt & ")")
            If myFileStream IsNot Nothing Then
                myFileStream.Flush()
                myFileStream.Close()
                myFileStream.Dispose()
            End If
            If myBoReader IsNot Nothing Then
                myBoReader.Close()
                myBoReader.Dispose()
            End If
            If myDnStream IsNot Nothing Then
                myDnStream.Close()
                myDnStream.Dispose()
            End If
            If myWebResponse IsNot Nothing Then
                myWebResponse.Close()
            End If

            'File was not transferred, try again
            If _nCnt <= _utilities.MaxRetries Then
                _nCnt += 1
                Log.Debug("Try again to start DownloadThread (Try: " & _nCnt & ")")
                Thread.Sleep(2000)

                If _withProgress Then
                    RaiseEvent Progress(Me, New EventArgsProgress(-nReadTotal, 0))
                End If

                DownloadThread()
            Else
                Log.Debug("Too many tries.")
                RaiseEvent Finish(Me, New EventArgsFinishDownload(False, ex, _destination, _nCnt))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Call back function for certificate validation. Accepts only certificates without ssl errors.
    ''' </summary>
    Public Function AcceptAllCertifications(ByVal sender As Object, ByVal certification As X509Certificate,
        ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean

        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    Private Sub ConfigDownloadThread()

        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim nLast As Long = 0
        Static n_totalTryCounter As Integer = 0

        Try
            'Create request object for downloading file from server
            'See: https://docs.microsoft.com/en-us/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-request-response-with-uri-scheme-ftp
            '     https://docs.microsoft.com/en-us/dotnet/api/system.net.webrequest.create?view=netframework-4.7.1
            Dim myWebRequest As WebRequest =
                    WebRequest.Create(httpProtocol + "://" + _url)

            'https://docs.microsoft.com/en-us/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-download-files-with-ftprequest
            'Standard: CacheIfAvailable = 1
            Dim myHttpRequestCachePolicy As New HttpRequestCachePolicy(HttpRequestCacheLevel.NoCacheNoStore)
            myWebRequest.CachePolicy = myHttpRequestCachePolicy

            'Connect to server and open stream to read from server
            Dim myWebResponse As WebResponse = myWebRequest.GetResponse()
            Dim myDnStream As Stream = myWebResponse.GetResponseStream()
            Dim myBoReader As New BinaryReader(myDnStream)
            Dim myFileStream As New FileStream(_destination & ".tmp", FileMode.Create)
            Try

                Dim nFileLen As Long = myWebResponse.ContentLength
                If _withProgress Then
                    RaiseEvent Progress(Me, New EventArgsProgress(0, nFileLen))
                End If

                Application.DoEvents()

                'Read binary data from download stream and write bin data to local stream.
                Dim myByteBuffer As Byte() = myBoReader.ReadBytes(100000)

                Dim b_continueDownloading As Boolean = True

                While b_continueDownloading And myByteBuffer.Length > 0

                    myFileStream.Write(myByteBuffer, 0, myByteBuffer.Length)

                    If _withProgress Then
                        If nLast <> myFileStream.Length Then
                            nLast = myFileStream.Length
                            RaiseEvent Progress(Me, New EventArgsProgress(myFileStream.Length, nFileLen))
                        End If
                    End If
                    myByteBuffer = myBoReader.ReadBytes(100000)
                End While

            Catch ex As ThreadAbortException
                Log.Warn("Thread aborted: " & ex.ToString())
            Finally
                myFileStream.Flush()
                myFileStream.Close()
                myFileStream.Dispose()
                myBoReader.Close()
                myBoReader.Dispose()
                myDnStream.Close()
                myDnStream.Dispose()
                myWebResponse.Close()
            End Try
            Log.Debug("Erfolgreich geladen: " & _destination)

            Dim newex As New Exception
            n_totalTryCounter = n_totalTryCounter + 1
            RaiseEvent Finish(Me, New EventArgsFinishDownload(True, newex, _destination, _nCnt))

        Catch exAb As ThreadAbortException
            Log.Debug("Download abgebrochen: " & _destination)

            _utilities.KillTsm(_destination & ".tmp")
            n_totalTryCounter = n_totalTryCounter + 1
            RaiseEvent Finish(Me, New EventArgsFinishDownload(False, exAb, _destination, _nCnt))
        Catch ex As WebException
            Log.Warn("WebException: " & _destination)
            Log.Warn(ex.ToString())
            n_totalTryCounter = n_totalTryCounter + 1
            _eGlobalEvent.Send("Event", "ResetInstallControl", "", "")

            'Set flag for MainForm to signal there is no internet connection
            _utilities.NoInternetConnection = True
            Log.Warn(_utilities.GetText("noInternetConnection"))
            _eGlobalEvent.Send("Event", "SetRetryCounterToMax", "", "")

            RaiseEvent Finish(Me, New EventArgsFinishDownload(False, ex, _destination, _nCnt))
        Catch ex As Exception
            Log.Warn("URL = " & _url & ", Destination = " & _destination)
            Log.Warn(ex.ToString())
            n_totalTryCounter = n_totalTryCounter + 1
            _eGlobalEvent.Send("Event", "ResetInstallControl", "", "")

            'Set flag for MainForm to signal there is no internet connection
            _utilities.NoInternetConnection = True
            Log.Warn(_utilities.GetText("noInternetConnection"))
            _eGlobalEvent.Send("Event", "SetRetryCounterToMax", "", "")

            RaiseEvent Finish(Me, New EventArgsFinishDownload(False, ex, _destination, _nCnt))
        End Try
    End Sub

    Private Sub UnZipFile()

        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Try
            RaiseEvent UnZip(Me, New EventArgsInteger(0))

            Dim myUnzip As Unzip
            If UCase(Right(_destination, 3)) = "ZIP" Then
                myUnzip = New Unzip(_destination, Path.GetDirectoryName(_destination) & "\")
                myUnzip.UnzipNow()
                _utilities.KillTsm(_destination)
            End If

            RaiseEvent UnZip(Me, New EventArgsInteger(100))

            Dim ex As New Exception

            If _withProgress Then
                RaiseEvent Progress(Me, New EventArgsProgress(100, 100))
            End If

            RaiseEvent Finish(Me, New EventArgsFinishDownload(True, ex, _destination, _nCnt))
        Catch exAb As ThreadAbortException
            If File.Exists(_destination) Then
                _utilities.KillTsm(_destination)
            End If

            _eGlobalEvent.Send("Event", "SCAN", "", "")
        Catch ex As Exception
            Log.Warn(ex.ToString())
            RaiseEvent Finish(Me, New EventArgsFinishDownload(False, ex, _destination, _nCnt))
        End Try
    End Sub

#End Region
End Class
