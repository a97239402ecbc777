<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CtlSectionContainer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    '''  Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">
    '''  true if managed resources should be disposed; otherwise, false.
    ''' </param>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
            If disposing Then
                _eGlobalEvent.Unregister()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    '''  Required method for Designer support - do not modify
    '''  the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CtlSectionContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.DoubleBuffered = True
        Me.Name = "CtlSectionContainer"
        Me.Size = New System.Drawing.Size(506, 281)
        Me.ResumeLayout(False)

    End Sub

End Class
