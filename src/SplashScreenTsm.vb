' Splash form that keeps a single copy running: on load it looks up processes named after the
' executing assembly and, if more than one exists, activates and restores the other copy's window
' and exits this one. Clicking the image closes the form.
Public NotInheritable Class SplashScreenTsm

    Private Shared ReadOnly Log As log4net.ILog = log4net.LogManager.GetLogger(GetType(SplashScreenTsm))
    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance

#Region "Start the program only once, otherwise bring to front"
    Private Sub SplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Highlights the already started programm
        Dim p() As Process = Process.GetProcessesByName(Reflection.Assembly.GetExecutingAssembly.GetName.Name)
        Log.Debug("Instanz: " & p.Length)
        If p.Length > 1 Then
            Log.Debug("SW Wizard ist bereits gestartet: " & p.Length)
            Try
                Dim other As Process = p(0)
                ' p(0) may be this process, so p(1) is taken instead; with three or more copies,
                ' whichever of the first two is not this one gets focus.
                If other.Id = Process.GetCurrentProcess().Id Then other = p(1)
                AppActivate(other.Id)
                NativeMethods.ShowWindow(other.MainWindowHandle.ToInt32(), _utilities.SwShownormal)
                Log.Info("Closing slash screen now")
                Application.Exit()
            Catch ex As Exception
                ' A failure while activating is only logged; the exit still happens.
                Log.Warn(ex.ToString)
                Application.Exit()
            End Try
        End If
    End Sub
#End Region



    Private Sub SplashScreenImage_Click(sender As Object, e As EventArgs) Handles SplashScreenImage.Click
        Me.Close()
    End Sub

End Class
