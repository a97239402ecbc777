<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlComponent
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            Me.ToolTipOnlineDate.Dispose()
            ToolTipComponent.Dispose()
            _sPictureToolTip.Dispose()

            MyContainer = Nothing

            If disposing Then
                _eGlobalEvent.Unregister()
            End If

        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ComponentNameLabel = New System.Windows.Forms.Label()
        Me.labelInstalledVersion = New System.Windows.Forms.Label()
        Me.labelActualVersion = New System.Windows.Forms.Label()
        Me.TableLayoutPanel_Right = New System.Windows.Forms.TableLayoutPanel()
        Me.SelectCheckbox = New System.Windows.Forms.CheckBox()
        Me.ComponentSize = New System.Windows.Forms.Label()
        Me.ActualStatusSymbol = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanelActualVersion = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBoxStatusOnlineVersion = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanelInstalledVersion = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBoxStatusLocalVersion = New System.Windows.Forms.PictureBox()
        Me.ToolTipComponent = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerUpdateComponent = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel_Left = New System.Windows.Forms.TableLayoutPanel()
        Me.InformationLabel = New System.Windows.Forms.Label()
        Me.InfoSymbol = New System.Windows.Forms.PictureBox()
        Me.ToolTipOnlineDate = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipLocalVersion = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipOnlineVersion = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerSpinner = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTipLocalInstallDate = New System.Windows.Forms.ToolTip(Me.components)
        Me.NewImageSymbol = New System.Windows.Forms.Label()
        Me.CtlVersionHistory = New SolmeFen.CtlVersionHist()
        Me.TableLayoutPanel_Right.SuspendLayout()
        CType(Me.ActualStatusSymbol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanelActualVersion.SuspendLayout()
        CType(Me.PictureBoxStatusOnlineVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanelInstalledVersion.SuspendLayout()
        CType(Me.PictureBoxStatusLocalVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel_Left.SuspendLayout()
        CType(Me.InfoSymbol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComponentNameLabel
        '
        Me.ComponentNameLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ComponentNameLabel.AutoEllipsis = True
        Me.ComponentNameLabel.BackColor = System.Drawing.Color.Transparent
        Me.ComponentNameLabel.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.ComponentNameLabel.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ComponentNameLabel.Location = New System.Drawing.Point(88, 0)
        Me.ComponentNameLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.ComponentNameLabel.Name = "ComponentNameLabel"
        Me.ComponentNameLabel.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.ComponentNameLabel.Size = New System.Drawing.Size(334, 25)
        Me.ComponentNameLabel.TabIndex = 9
        Me.ComponentNameLabel.Text = "ComponentNameLabel"
        '
        'labelInstalledVersion
        '
        Me.labelInstalledVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.labelInstalledVersion.Location = New System.Drawing.Point(16, 6)
        Me.labelInstalledVersion.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.labelInstalledVersion.Name = "labelInstalledVersion"
        Me.labelInstalledVersion.Size = New System.Drawing.Size(70, 17)
        Me.labelInstalledVersion.TabIndex = 0
        Me.labelInstalledVersion.Text = "labInstVer"
        '
        'labelActualVersion
        '
        Me.labelActualVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.labelActualVersion.Location = New System.Drawing.Point(0, 6)
        Me.labelActualVersion.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.labelActualVersion.Name = "labelActualVersion"
        Me.labelActualVersion.Size = New System.Drawing.Size(70, 17)
        Me.labelActualVersion.TabIndex = 2
        Me.labelActualVersion.Text = "labActVer"
        Me.labelActualVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TableLayoutPanel_Right
        '
        Me.TableLayoutPanel_Right.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel_Right.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel_Right.ColumnCount = 6
        Me.TableLayoutPanel_Right.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel_Right.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel_Right.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel_Right.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 73.0!))
        Me.TableLayoutPanel_Right.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
        Me.TableLayoutPanel_Right.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 87.0!))
        Me.TableLayoutPanel_Right.Controls.Add(Me.SelectCheckbox, 5, 0)
        Me.TableLayoutPanel_Right.Controls.Add(Me.ComponentSize, 4, 0)
        Me.TableLayoutPanel_Right.Controls.Add(Me.ActualStatusSymbol, 3, 0)
        Me.TableLayoutPanel_Right.Controls.Add(Me.TableLayoutPanelActualVersion, 2, 0)
        Me.TableLayoutPanel_Right.Controls.Add(Me.TableLayoutPanelInstalledVersion, 1, 0)
        Me.TableLayoutPanel_Right.Location = New System.Drawing.Point(421, 0)
        Me.TableLayoutPanel_Right.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel_Right.Name = "TableLayoutPanel_Right"
        Me.TableLayoutPanel_Right.RowCount = 1
        Me.TableLayoutPanel_Right.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel_Right.Size = New System.Drawing.Size(409, 25)
        Me.TableLayoutPanel_Right.TabIndex = 10
        '
        'SelectCheckbox
        '
        Me.SelectCheckbox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectCheckbox.AutoSize = True
        Me.SelectCheckbox.CheckAlign = System.Drawing.ContentAlignment.TopRight
        Me.SelectCheckbox.Location = New System.Drawing.Point(371, 4)
        Me.SelectCheckbox.Margin = New System.Windows.Forms.Padding(0, 4, 23, 0)
        Me.SelectCheckbox.Name = "SelectCheckbox"
        Me.SelectCheckbox.Size = New System.Drawing.Size(15, 21)
        Me.SelectCheckbox.TabIndex = 12
        Me.SelectCheckbox.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SelectCheckbox.UseVisualStyleBackColor = True
        '
        'ComponentSize
        '
        Me.ComponentSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ComponentSize.Location = New System.Drawing.Point(257, 6)
        Me.ComponentSize.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.ComponentSize.Name = "ComponentSize"
        Me.ComponentSize.Size = New System.Drawing.Size(62, 19)
        Me.ComponentSize.TabIndex = 4
        Me.ComponentSize.Text = "Size"
        Me.ComponentSize.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ActualStatusSymbol
        '
        Me.ActualStatusSymbol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActualStatusSymbol.Location = New System.Drawing.Point(213, 1)
        Me.ActualStatusSymbol.Margin = New System.Windows.Forms.Padding(3, 1, 9, 0)
        Me.ActualStatusSymbol.Name = "ActualStatusSymbol"
        Me.ActualStatusSymbol.Size = New System.Drawing.Size(32, 20)
        Me.ActualStatusSymbol.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.ActualStatusSymbol.TabIndex = 13
        Me.ActualStatusSymbol.TabStop = False
        '
        'TableLayoutPanelActualVersion
        '
        Me.TableLayoutPanelActualVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelActualVersion.ColumnCount = 2
        Me.TableLayoutPanelActualVersion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelActualVersion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.TableLayoutPanelActualVersion.Controls.Add(Me.labelActualVersion, 0, 0)
        Me.TableLayoutPanelActualVersion.Controls.Add(Me.PictureBoxStatusOnlineVersion, 1, 0)
        Me.TableLayoutPanelActualVersion.Location = New System.Drawing.Point(91, 0)
        Me.TableLayoutPanelActualVersion.Margin = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.TableLayoutPanelActualVersion.Name = "TableLayoutPanelActualVersion"
        Me.TableLayoutPanelActualVersion.RowCount = 1
        Me.TableLayoutPanelActualVersion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelActualVersion.Size = New System.Drawing.Size(86, 23)
        Me.TableLayoutPanelActualVersion.TabIndex = 15
        '
        'PictureBoxStatusOnlineVersion
        '
        Me.PictureBoxStatusOnlineVersion.Image = Global.SolmeFen.My.Resources.Resources.BoxWhite
        Me.PictureBoxStatusOnlineVersion.Location = New System.Drawing.Point(70, 6)
        Me.PictureBoxStatusOnlineVersion.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.PictureBoxStatusOnlineVersion.Name = "PictureBoxStatusOnlineVersion"
        Me.PictureBoxStatusOnlineVersion.Size = New System.Drawing.Size(14, 14)
        Me.PictureBoxStatusOnlineVersion.TabIndex = 3
        Me.PictureBoxStatusOnlineVersion.TabStop = False
        '
        'TableLayoutPanelInstalledVersion
        '
        Me.TableLayoutPanelInstalledVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelInstalledVersion.ColumnCount = 2
        Me.TableLayoutPanelInstalledVersion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.TableLayoutPanelInstalledVersion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelInstalledVersion.Controls.Add(Me.labelInstalledVersion, 1, 0)
        Me.TableLayoutPanelInstalledVersion.Controls.Add(Me.PictureBoxStatusLocalVersion, 0, 0)
        Me.TableLayoutPanelInstalledVersion.Location = New System.Drawing.Point(5, 0)
        Me.TableLayoutPanelInstalledVersion.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.TableLayoutPanelInstalledVersion.Name = "TableLayoutPanelInstalledVersion"
        Me.TableLayoutPanelInstalledVersion.RowCount = 1
        Me.TableLayoutPanelInstalledVersion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelInstalledVersion.Size = New System.Drawing.Size(86, 23)
        Me.TableLayoutPanelInstalledVersion.TabIndex = 14
        '
        'PictureBoxStatusLocalVersion
        '
        Me.PictureBoxStatusLocalVersion.BackColor = System.Drawing.Color.Transparent
        Me.PictureBoxStatusLocalVersion.Image = Global.SolmeFen.My.Resources.Resources.BoxWhite
        Me.PictureBoxStatusLocalVersion.Location = New System.Drawing.Point(0, 6)
        Me.PictureBoxStatusLocalVersion.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.PictureBoxStatusLocalVersion.Name = "PictureBoxStatusLocalVersion"
        Me.PictureBoxStatusLocalVersion.Size = New System.Drawing.Size(14, 14)
        Me.PictureBoxStatusLocalVersion.TabIndex = 1
        Me.PictureBoxStatusLocalVersion.TabStop = False
        '
        'TimerUpdateComponent
        '
        Me.TimerUpdateComponent.Interval = 50
        '
        'TableLayoutPanel_Left
        '
        Me.TableLayoutPanel_Left.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel_Left.AutoSize = True
        Me.TableLayoutPanel_Left.ColumnCount = 3
        Me.TableLayoutPanel_Left.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 58.0!))
        Me.TableLayoutPanel_Left.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel_Left.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel_Left.Controls.Add(Me.NewImageSymbol, 0, 0)
        Me.TableLayoutPanel_Left.Controls.Add(Me.InformationLabel, 2, 1)
        Me.TableLayoutPanel_Left.Controls.Add(Me.ComponentNameLabel, 2, 0)
        Me.TableLayoutPanel_Left.Controls.Add(Me.InfoSymbol, 1, 0)
        Me.TableLayoutPanel_Left.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel_Left.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.TableLayoutPanel_Left.Name = "TableLayoutPanel_Left"
        Me.TableLayoutPanel_Left.RowCount = 2
        Me.TableLayoutPanel_Left.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel_Left.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel_Left.Size = New System.Drawing.Size(422, 51)
        Me.TableLayoutPanel_Left.TabIndex = 13
        '
        'InformationLabel
        '
        Me.InformationLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InformationLabel.AutoSize = True
        Me.InformationLabel.BackColor = System.Drawing.Color.Transparent
        Me.InformationLabel.Location = New System.Drawing.Point(88, 30)
        Me.InformationLabel.Margin = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.InformationLabel.Name = "InformationLabel"
        Me.InformationLabel.Size = New System.Drawing.Size(334, 21)
        Me.InformationLabel.TabIndex = 14
        Me.InformationLabel.Text = "InformationLabel"
        '
        'InfoSymbol
        '
        Me.InfoSymbol.Image = Global.SolmeFen.My.Resources.Resources.Info
        Me.InfoSymbol.Location = New System.Drawing.Point(58, 0)
        Me.InfoSymbol.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.InfoSymbol.Name = "InfoSymbol"
        Me.InfoSymbol.Size = New System.Drawing.Size(23, 23)
        Me.InfoSymbol.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.InfoSymbol.TabIndex = 11
        Me.InfoSymbol.TabStop = False
        '
        'TimerSpinner
        '
        Me.TimerSpinner.Interval = 5
        '
        'NewImageSymbol
        '
        Me.NewImageSymbol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewImageSymbol.BackColor = System.Drawing.Color.Transparent
        Me.NewImageSymbol.Image = Global.SolmeFen.My.Resources.Resources.NewSymbol_7
        Me.NewImageSymbol.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.NewImageSymbol.Location = New System.Drawing.Point(8, 0)
        Me.NewImageSymbol.Margin = New System.Windows.Forms.Padding(0)
        Me.NewImageSymbol.Name = "NewImageSymbol"
        Me.NewImageSymbol.Size = New System.Drawing.Size(50, 25)
        Me.NewImageSymbol.TabIndex = 14
        Me.NewImageSymbol.Visible = False
        '
        'CtlVersionHistory
        '
        Me.CtlVersionHistory.AutoSize = True
        Me.CtlVersionHistory.BackColor = System.Drawing.Color.Transparent
        Me.CtlVersionHistory.Location = New System.Drawing.Point(91, 51)
        Me.CtlVersionHistory.Name = "CtlVersionHistory"
        Me.CtlVersionHistory.Size = New System.Drawing.Size(341, 142)
        Me.CtlVersionHistory.TabIndex = 0
        Me.CtlVersionHistory.Visible = False
        '
        'CtlComponent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel_Right)
        Me.Controls.Add(Me.TableLayoutPanel_Left)
        Me.Controls.Add(Me.CtlVersionHistory)
        Me.DoubleBuffered = True
        Me.Name = "CtlComponent"
        Me.Size = New System.Drawing.Size(830, 495)
        Me.TableLayoutPanel_Right.ResumeLayout(False)
        Me.TableLayoutPanel_Right.PerformLayout()
        CType(Me.ActualStatusSymbol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanelActualVersion.ResumeLayout(False)
        CType(Me.PictureBoxStatusOnlineVersion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanelInstalledVersion.ResumeLayout(False)
        CType(Me.PictureBoxStatusLocalVersion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel_Left.ResumeLayout(False)
        Me.TableLayoutPanel_Left.PerformLayout()
        CType(Me.InfoSymbol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComponentNameLabel As Label
    Friend WithEvents labelInstalledVersion As Label
    Friend WithEvents labelActualVersion As Label
    Friend WithEvents TableLayoutPanel_Right As TableLayoutPanel
    Friend WithEvents ComponentSize As Label
    Friend WithEvents InfoSymbol As PictureBox
    Friend WithEvents ToolTipComponent As ToolTip
    Friend WithEvents SelectCheckbox As CheckBox
    Friend WithEvents ActualStatusSymbol As PictureBox
    Friend WithEvents TimerUpdateComponent As Timer
    Friend WithEvents CtlVersionHistory As CtlVersionHist
    Friend WithEvents TableLayoutPanel_Left As TableLayoutPanel
    Friend WithEvents InformationLabel As Label
    Friend WithEvents ToolTipOnlineDate As ToolTip
    Friend WithEvents TableLayoutPanelInstalledVersion As TableLayoutPanel
    Friend WithEvents PictureBoxStatusLocalVersion As PictureBox
    Friend WithEvents TableLayoutPanelActualVersion As TableLayoutPanel
    Friend WithEvents PictureBoxStatusOnlineVersion As PictureBox
    Friend WithEvents ToolTipLocalVersion As ToolTip
    Friend WithEvents ToolTipOnlineVersion As ToolTip
    Friend WithEvents TimerSpinner As Timer
    Friend WithEvents PictureBoxSpinner As PictureBox
    Friend WithEvents ToolTipLocalInstallDate As ToolTip
    Friend WithEvents NewImageSymbol As Label
End Class
