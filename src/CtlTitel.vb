' Title banner control whose Load handler registers its own message writer, which the designer
' half's Dispose unregisters; clicking the logo picture opens a web address.
Imports log4net
Imports log4net.Core

Public Class CtlTitel


    'Eventlog-Konfugguration
    Private Shared ReadOnly Log As ILog = LogManager.GetLogger(GetType(CtlTitel))
    Private WithEvents _eGlobalEvent As New SolmeFen.ClsMsgWriter


    Private Sub TitelCtl_Load(sender As Object, e As EventArgs) Handles Me.Load


        Log.Logger.Log(Nothing, Level.Verbose, "+++", Nothing)

        ' Register Meldungs Handler
        _eGlobalEvent.Register()


    End Sub

    Private Sub BrarivikLogo_Click(sender As Object, e As EventArgs) Handles BrarivikLogo.Click


        ' Explorer opens the URL in the default browser; Mono's shell execution finds no opener.
        System.Diagnostics.Process.Start("explorer", "https://www.vendor.example")


    End Sub
End Class
