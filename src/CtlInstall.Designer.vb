<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlInstall
    Inherits System.Windows.Forms.UserControl

    'UserControl Overrides Dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanelInstall = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelTitel = New System.Windows.Forms.Label()
        Me.ProgressBarTotal = New System.Windows.Forms.ProgressBar()
        Me.ProgressBarCurrent = New System.Windows.Forms.ProgressBar()
        Me.LabelSelection = New System.Windows.Forms.Label()
        Me.LabelSize = New System.Windows.Forms.Label()
        Me.LabelProgress = New System.Windows.Forms.Label()
        Me.LabelCurrentDownload = New System.Windows.Forms.Label()
        Me.LabelTotalDownload = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanelInstall.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanelInstall
        '
        Me.TableLayoutPanelInstall.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanelInstall.ColumnCount = 5
        Me.TableLayoutPanelInstall.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanelInstall.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanelInstall.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelInstall.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanelInstall.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanelInstall.Controls.Add(Me.LabelTitel, 2, 0)
        Me.TableLayoutPanelInstall.Controls.Add(Me.ProgressBarTotal, 1, 2)
        Me.TableLayoutPanelInstall.Controls.Add(Me.ProgressBarCurrent, 1, 1)
        Me.TableLayoutPanelInstall.Controls.Add(Me.LabelSelection, 4, 1)
        Me.TableLayoutPanelInstall.Controls.Add(Me.LabelSize, 4, 2)
        Me.TableLayoutPanelInstall.Controls.Add(Me.LabelProgress, 0, 0)
        Me.TableLayoutPanelInstall.Controls.Add(Me.LabelCurrentDownload, 0, 1)
        Me.TableLayoutPanelInstall.Controls.Add(Me.LabelTotalDownload, 0, 2)
        Me.TableLayoutPanelInstall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelInstall.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelInstall.Name = "TableLayoutPanelInstall"
        Me.TableLayoutPanelInstall.RowCount = 4
        Me.TableLayoutPanelInstall.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelInstall.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.TableLayoutPanelInstall.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 17.0!))
        Me.TableLayoutPanelInstall.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 17.0!))
        Me.TableLayoutPanelInstall.Size = New System.Drawing.Size(794, 69)
        Me.TableLayoutPanelInstall.TabIndex = 0
        '
        'LabelTitel
        '
        Me.LabelTitel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTitel.AutoSize = True
        Me.LabelTitel.Location = New System.Drawing.Point(113, 0)
        Me.LabelTitel.Name = "LabelTitel"
        Me.LabelTitel.Size = New System.Drawing.Size(548, 19)
        Me.LabelTitel.TabIndex = 1
        Me.LabelTitel.Text = "LabelTitel"
        Me.LabelTitel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBarTotal
        '
        Me.ProgressBarTotal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelInstall.SetColumnSpan(Me.ProgressBarTotal, 3)
        Me.ProgressBarTotal.Location = New System.Drawing.Point(53, 38)
        Me.ProgressBarTotal.Name = "ProgressBarTotal"
        Me.ProgressBarTotal.Size = New System.Drawing.Size(668, 11)
        Me.ProgressBarTotal.Step = 1
        Me.ProgressBarTotal.TabIndex = 0
        '
        'ProgressBarCurrent
        '
        Me.ProgressBarCurrent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelInstall.SetColumnSpan(Me.ProgressBarCurrent, 3)
        Me.ProgressBarCurrent.Location = New System.Drawing.Point(53, 22)
        Me.ProgressBarCurrent.Name = "ProgressBarCurrent"
        Me.ProgressBarCurrent.Size = New System.Drawing.Size(668, 10)
        Me.ProgressBarCurrent.Step = 1
        Me.ProgressBarCurrent.TabIndex = 6
        '
        'LabelSelection
        '
        Me.LabelSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelSelection.AutoSize = True
        Me.LabelSelection.Location = New System.Drawing.Point(727, 19)
        Me.LabelSelection.Name = "LabelSelection"
        Me.LabelSelection.Size = New System.Drawing.Size(64, 16)
        Me.LabelSelection.TabIndex = 5
        Me.LabelSelection.Text = "x of x"
        Me.LabelSelection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSize
        '
        Me.LabelSize.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelSize.AutoSize = True
        Me.LabelSize.Location = New System.Drawing.Point(727, 35)
        Me.LabelSize.Name = "LabelSize"
        Me.LabelSize.Size = New System.Drawing.Size(64, 17)
        Me.LabelSize.TabIndex = 4
        Me.LabelSize.Text = "xx MB"
        Me.LabelSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelProgress
        '
        Me.LabelProgress.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelProgress.AutoSize = True
        Me.TableLayoutPanelInstall.SetColumnSpan(Me.LabelProgress, 2)
        Me.LabelProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelProgress.Location = New System.Drawing.Point(3, 0)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(104, 19)
        Me.LabelProgress.TabIndex = 7
        Me.LabelProgress.Text = "progress [%]"
        '
        'LabelCurrentDownload
        '
        Me.LabelCurrentDownload.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelCurrentDownload.AutoSize = True
        Me.LabelCurrentDownload.Location = New System.Drawing.Point(3, 19)
        Me.LabelCurrentDownload.Name = "LabelCurrentDownload"
        Me.LabelCurrentDownload.Size = New System.Drawing.Size(44, 16)
        Me.LabelCurrentDownload.TabIndex = 8
        Me.LabelCurrentDownload.Text = "current"
        '
        'LabelTotalDownload
        '
        Me.LabelTotalDownload.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTotalDownload.AutoSize = True
        Me.LabelTotalDownload.Location = New System.Drawing.Point(3, 35)
        Me.LabelTotalDownload.Name = "LabelTotalDownload"
        Me.LabelTotalDownload.Size = New System.Drawing.Size(44, 17)
        Me.LabelTotalDownload.TabIndex = 9
        Me.LabelTotalDownload.Text = "total"
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'CtlInstall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TableLayoutPanelInstall)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "CtlInstall"
        Me.Size = New System.Drawing.Size(794, 69)
        Me.TableLayoutPanelInstall.ResumeLayout(False)
        Me.TableLayoutPanelInstall.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanelInstall As TableLayoutPanel
    Friend WithEvents LabelTitel As Label
    Friend WithEvents LabelSize As Label
    Friend WithEvents ProgressBarTotal As ProgressBar
    Friend WithEvents Timer1 As Timer
    Friend WithEvents LabelSelection As Label
    Friend WithEvents ProgressBarCurrent As ProgressBar
    Friend WithEvents LabelProgress As Label
    Friend WithEvents LabelCurrentDownload As Label
    Friend WithEvents LabelTotalDownload As Label
End Class
