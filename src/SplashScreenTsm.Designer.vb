<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreenTsm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SplashScreenImage = New System.Windows.Forms.PictureBox()
        CType(Me.SplashScreenImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplashScreenImage
        '
        Me.SplashScreenImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SplashScreenImage.Image = My.Resources.Resources.Splash_Screen_SolmeFen
        Me.SplashScreenImage.Location = New System.Drawing.Point(0, 0)
        Me.SplashScreenImage.Margin = New System.Windows.Forms.Padding(0)
        Me.SplashScreenImage.Name = "SplashScreenImage"
        Me.SplashScreenImage.Size = New System.Drawing.Size(456, 160)
        Me.SplashScreenImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.SplashScreenImage.TabIndex = 0
        Me.SplashScreenImage.TabStop = False
        '
        'SplashScreenTsm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.PaleGreen
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(456, 160)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplashScreenImage)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashScreenTsm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TransparencyKey = System.Drawing.Color.PaleGreen
        CType(Me.SplashScreenImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplashScreenImage As PictureBox
End Class
