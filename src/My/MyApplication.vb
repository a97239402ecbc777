' Logs a startup marker and pauses two seconds during the Startup event, and logs any unhandled
' exception with its full details before ending the process.
Imports System.Threading
Imports log4net
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    Partial Friend Class MyApplication

        Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance

        Private Shared ReadOnly Logger As ILog = LogManager.GetLogger(GetType(MyApplication))

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As StartupEventArgs) _
            Handles Me.Startup
            Logger.Debug("+++")

            ' Blocking the Startup handler delays creating the main form, so the splash screen
            ' stays visible meanwhile.
            Thread.Sleep(2000)
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs) _
            Handles Me.UnhandledException
            Logger.Fatal($"Unhandled exception occured!")
            ' ToString includes the exception type, message and stack trace.
            Logger.Fatal($"{e.Exception.ToString()}")
            End
        End Sub

        ''' <summary>
        ''' Saves the settings and logs the end of the program.
        ''' </summary>
        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As EventArgs)
            _utilities.MySettings.XmlSerialize(_utilities.MyWizXml)
            Logger.Debug("---")
        End Sub

    End Class

End Namespace
