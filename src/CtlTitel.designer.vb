<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlTitel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If

            If disposing Then
                Me._eGlobalEvent.Unregister()
            End If

        Finally
            MyBase.Dispose(disposing)

        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel_Titel = New System.Windows.Forms.TableLayoutPanel()
        Me.Claim = New System.Windows.Forms.PictureBox()
        Me.BrarivikLogo = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel_Titel.SuspendLayout()
        CType(Me.Claim, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BrarivikLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel_Titel
        '
        Me.TableLayoutPanel_Titel.ColumnCount = 2
        Me.TableLayoutPanel_Titel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel_Titel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel_Titel.Controls.Add(Me.Claim, 0, 0)
        Me.TableLayoutPanel_Titel.Controls.Add(Me.BrarivikLogo, 1, 0)
        Me.TableLayoutPanel_Titel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel_Titel.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel_Titel.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel_Titel.Name = "TableLayoutPanel_Titel"
        Me.TableLayoutPanel_Titel.RowCount = 1
        Me.TableLayoutPanel_Titel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel_Titel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 92.0!))
        Me.TableLayoutPanel_Titel.Size = New System.Drawing.Size(846, 92)
        Me.TableLayoutPanel_Titel.TabIndex = 0
        '
        'Claim
        '
        Me.Claim.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Claim.Image = My.Resources.Resources.SolmeFen_Claim
        Me.Claim.InitialImage = Nothing
        Me.Claim.Location = New System.Drawing.Point(0, 0)
        Me.Claim.Margin = New System.Windows.Forms.Padding(0)
        Me.Claim.Name = "Claim"
        Me.Claim.Size = New System.Drawing.Size(337, 92)
        Me.Claim.TabIndex = 0
        Me.Claim.TabStop = False
        '
        'BrarivikLogo
        '
        Me.BrarivikLogo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrarivikLogo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BrarivikLogo.Image = My.Resources.Resources.SolmeFen_Logo
        Me.BrarivikLogo.InitialImage = Nothing
        Me.BrarivikLogo.Location = New System.Drawing.Point(543, 0)
        Me.BrarivikLogo.Margin = New System.Windows.Forms.Padding(0)
        Me.BrarivikLogo.Name = "BrarivikLogo"
        Me.BrarivikLogo.Size = New System.Drawing.Size(303, 92)
        Me.BrarivikLogo.TabIndex = 1
        Me.BrarivikLogo.TabStop = False
        '
        'CtlTitel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Controls.Add(Me.TableLayoutPanel_Titel)
        Me.DoubleBuffered = True
        Me.Name = "CtlTitel"
        Me.Size = New System.Drawing.Size(846, 92)
        Me.TableLayoutPanel_Titel.ResumeLayout(False)
        CType(Me.Claim, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BrarivikLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel_Titel As TableLayoutPanel
    Friend WithEvents Claim As PictureBox
    Friend WithEvents BrarivikLogo As PictureBox
End Class
