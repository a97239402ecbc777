<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MainWindow
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            If disposing Then
                _eGlobalEvent.Unregister()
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Me.TableLayoutPanelStart = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBox_DE_EN = New System.Windows.Forms.PictureBox()
        Me.labInstVer = New System.Windows.Forms.Label()
        Me.labActVer = New System.Windows.Forms.Label()
        Me.labelDelta = New System.Windows.Forms.Label()
        Me.labSize = New System.Windows.Forms.Label()
        Me.labSel = New System.Windows.Forms.Label()
        Me.PictureBox_TsmTitel = New System.Windows.Forms.PictureBox()
        Me.TimerSectionContainerFocus = New System.Windows.Forms.Timer(Me.components)
        Me.ActionCtrl = New SolmeFen.CtlAction()
        Me.IdentCtrl = New SolmeFen.CtlTitel()
        Me.SectionContainer = New SolmeFen.CtlSectionContainer()
        Me.InstallCtl = New SolmeFen.CtlInstall()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.panBorder = New System.Windows.Forms.Panel()
        Me.TableLayoutPanelStart.SuspendLayout()
        CType(Me.PictureBox_DE_EN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_TsmTitel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanelStart
        '
        Me.TableLayoutPanelStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelStart.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanelStart.ColumnCount = 6
        Me.TableLayoutPanelStart.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelStart.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanelStart.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanelStart.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 73.0!))
        Me.TableLayoutPanelStart.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
        Me.TableLayoutPanelStart.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 93.0!))
        Me.TableLayoutPanelStart.Controls.Add(Me.PictureBox_DE_EN, 0, 1)
        Me.TableLayoutPanelStart.Controls.Add(Me.labInstVer, 1, 1)
        Me.TableLayoutPanelStart.Controls.Add(Me.labActVer, 2, 1)
        Me.TableLayoutPanelStart.Controls.Add(Me.labelDelta, 3, 1)
        Me.TableLayoutPanelStart.Controls.Add(Me.labSize, 4, 1)
        Me.TableLayoutPanelStart.Controls.Add(Me.labSel, 5, 1)
        Me.TableLayoutPanelStart.Controls.Add(Me.PictureBox_TsmTitel, 0, 0)
        Me.TableLayoutPanelStart.Location = New System.Drawing.Point(3, 97)
        Me.TableLayoutPanelStart.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.TableLayoutPanelStart.Name = "TableLayoutPanelStart"
        Me.TableLayoutPanelStart.RowCount = 2
        Me.TableLayoutPanelStart.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.TableLayoutPanelStart.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.TableLayoutPanelStart.Size = New System.Drawing.Size(1044, 62)
        Me.TableLayoutPanelStart.TabIndex = 11
        '
        'PictureBox_DE_EN
        '
        Me.PictureBox_DE_EN.Image = My.Resources.Resources.SolmeFen_DE_EN_Support
        Me.PictureBox_DE_EN.Location = New System.Drawing.Point(0, 31)
        Me.PictureBox_DE_EN.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox_DE_EN.Name = "PictureBox_DE_EN"
        Me.PictureBox_DE_EN.Size = New System.Drawing.Size(241, 31)
        Me.PictureBox_DE_EN.TabIndex = 1
        Me.PictureBox_DE_EN.TabStop = False
        '
        'labInstVer
        '
        Me.labInstVer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labInstVer.AutoSize = True
        Me.labInstVer.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labInstVer.Location = New System.Drawing.Point(630, 37)
        Me.labInstVer.Margin = New System.Windows.Forms.Padding(0, 6, 0, 6)
        Me.labInstVer.Name = "labInstVer"
        Me.labInstVer.Size = New System.Drawing.Size(45, 19)
        Me.labInstVer.TabIndex = 6
        Me.labInstVer.Text = "Lokal"
        Me.labInstVer.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'labActVer
        '
        Me.labActVer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labActVer.AutoSize = True
        Me.labActVer.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labActVer.Location = New System.Drawing.Point(756, 37)
        Me.labActVer.Margin = New System.Windows.Forms.Padding(0, 6, 0, 6)
        Me.labActVer.Name = "labActVer"
        Me.labActVer.Size = New System.Drawing.Size(54, 19)
        Me.labActVer.TabIndex = 2
        Me.labActVer.Text = "Online"
        Me.labActVer.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'labelDelta
        '
        Me.labelDelta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labelDelta.AutoSize = True
        Me.labelDelta.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labelDelta.Location = New System.Drawing.Point(836, 37)
        Me.labelDelta.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.labelDelta.Name = "labelDelta"
        Me.labelDelta.Size = New System.Drawing.Size(44, 19)
        Me.labelDelta.TabIndex = 12
        Me.labelDelta.Text = "Delta"
        Me.labelDelta.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'labSize
        '
        Me.labSize.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labSize.AutoSize = True
        Me.labSize.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labSize.Location = New System.Drawing.Point(886, 37)
        Me.labSize.Margin = New System.Windows.Forms.Padding(3, 6, 0, 6)
        Me.labSize.Name = "labSize"
        Me.labSize.Size = New System.Drawing.Size(65, 19)
        Me.labSize.TabIndex = 4
        Me.labSize.Text = "Größe"
        Me.labSize.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'labSel
        '
        Me.labSel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labSel.AutoSize = True
        Me.labSel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labSel.Location = New System.Drawing.Point(954, 37)
        Me.labSel.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.labSel.Name = "labSel"
        Me.labSel.Size = New System.Drawing.Size(87, 19)
        Me.labSel.TabIndex = 5
        Me.labSel.Text = "Auswahl"
        Me.labSel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'PictureBox_TsmTitel
        '
        Me.TableLayoutPanelStart.SetColumnSpan(Me.PictureBox_TsmTitel, 6)
        Me.PictureBox_TsmTitel.Image = My.Resources.Resources.SolmeFen_Titel
        Me.PictureBox_TsmTitel.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_TsmTitel.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox_TsmTitel.Name = "PictureBox_TsmTitel"
        Me.PictureBox_TsmTitel.Size = New System.Drawing.Size(491, 31)
        Me.PictureBox_TsmTitel.TabIndex = 0
        Me.PictureBox_TsmTitel.TabStop = False
        '
        'TimerSectionContainerFocus
        '
        Me.TimerSectionContainerFocus.Interval = 1000
        '
        'ActionCtrl
        '
        Me.ActionCtrl.BackColor = System.Drawing.Color.White
        Me.ActionCtrl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionCtrl.Location = New System.Drawing.Point(0, 556)
        Me.ActionCtrl.Margin = New System.Windows.Forms.Padding(0)
        Me.ActionCtrl.Name = "ActionCtrl"
        Me.ActionCtrl.Size = New System.Drawing.Size(1047, 73)
        Me.ActionCtrl.TabIndex = 14
        '
        'IdentCtrl
        '
        Me.IdentCtrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IdentCtrl.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.IdentCtrl.Location = New System.Drawing.Point(0, 0)
        Me.IdentCtrl.Margin = New System.Windows.Forms.Padding(0)
        Me.IdentCtrl.Name = "IdentCtrl"
        Me.IdentCtrl.Size = New System.Drawing.Size(1047, 96)
        Me.IdentCtrl.TabIndex = 13
        '
        'SectionContainer
        '
        Me.SectionContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SectionContainer.AutoScroll = True
        Me.SectionContainer.AutoScrollMinSize = New System.Drawing.Size(3, 3)
        Me.SectionContainer.BackColor = System.Drawing.Color.Transparent
        Me.SectionContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SectionContainer.EnableCheckBoxes = False
        Me.SectionContainer.Location = New System.Drawing.Point(4, 164)
        Me.SectionContainer.Margin = New System.Windows.Forms.Padding(5)
        Me.SectionContainer.Name = "SectionContainer"
        Me.SectionContainer.ScrollPosY = 0
        Me.SectionContainer.Size = New System.Drawing.Size(1039, 315)
        Me.SectionContainer.TabIndex = 6
        '
        'InstallCtl
        '
        Me.InstallCtl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InstallCtl.BackColor = System.Drawing.Color.Transparent
        Me.InstallCtl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InstallCtl.Location = New System.Drawing.Point(4, 482)
        Me.InstallCtl.Margin = New System.Windows.Forms.Padding(5)
        Me.InstallCtl.Name = "InstallCtl"
        Me.InstallCtl.Padding = New System.Windows.Forms.Padding(12, 5, 0, 0)
        Me.InstallCtl.Size = New System.Drawing.Size(1039, 74)
        Me.InstallCtl.TabIndex = 2
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'panBorder
        '
        Me.panBorder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panBorder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panBorder.Location = New System.Drawing.Point(4, 164)
        Me.panBorder.Name = "panBorder"
        Me.panBorder.Size = New System.Drawing.Size(1039, 315)
        Me.panBorder.TabIndex = 15
        '
        'MainWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1047, 629)
        Me.Controls.Add(Me.ActionCtrl)
        Me.Controls.Add(Me.IdentCtrl)
        Me.Controls.Add(Me.TableLayoutPanelStart)
        Me.Controls.Add(Me.SectionContainer)
        Me.Controls.Add(Me.InstallCtl)
        Me.Controls.Add(Me.panBorder)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(880, 390)
        Me.Name = "MainWindow"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TableLayoutPanelStart.ResumeLayout(False)
        Me.TableLayoutPanelStart.PerformLayout()
        CType(Me.PictureBox_DE_EN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_TsmTitel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents InstallCtl As CtlInstall
    Friend WithEvents SectionContainer As CtlSectionContainer
    Friend WithEvents TableLayoutPanelStart As TableLayoutPanel
    Friend WithEvents labActVer As Label
    Friend WithEvents labSize As Label
    Friend WithEvents IdentCtrl As CtlTitel
    Friend WithEvents labSel As Label
    Friend WithEvents labInstVer As Label
    Friend WithEvents ActionCtrl As CtlAction
    Friend WithEvents TimerSectionContainerFocus As Timer
    Friend WithEvents labelDelta As Label
    Friend WithEvents PictureBox_TsmTitel As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox_DE_EN As System.Windows.Forms.PictureBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents panBorder As System.Windows.Forms.Panel
End Class
