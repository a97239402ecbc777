<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlAction
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonOpenFolder = New System.Windows.Forms.Button()
        Me.ButtonEnd = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonInstallation = New System.Windows.Forms.Button()
        Me.ButtonDownload = New System.Windows.Forms.Button()
        Me.ButtonScan = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonReleaseNotes = New System.Windows.Forms.Button()
        Me.ButtonHelp = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonOpenFolder, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonEnd, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonCancel, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonInstallation, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonDownload, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonScan, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(848, 89)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ButtonOpenFolder
        '
        Me.ButtonOpenFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ButtonOpenFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold)
        Me.ButtonOpenFolder.Image = My.Resources.Resources.Open_Folder_42
        Me.ButtonOpenFolder.Location = New System.Drawing.Point(487, 3)
        Me.ButtonOpenFolder.Name = "ButtonOpenFolder"
        Me.ButtonOpenFolder.Size = New System.Drawing.Size(115, 83)
        Me.ButtonOpenFolder.TabIndex = 22
        Me.ButtonOpenFolder.Text = "Archive öffnen"
        Me.ButtonOpenFolder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonOpenFolder.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonOpenFolder.UseVisualStyleBackColor = True
        '
        'ButtonEnd
        '
        Me.ButtonEnd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ButtonEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold)
        Me.ButtonEnd.Image = My.Resources.Resources.Exit_42
        Me.ButtonEnd.Location = New System.Drawing.Point(729, 3)
        Me.ButtonEnd.Name = "ButtonEnd"
        Me.ButtonEnd.Size = New System.Drawing.Size(116, 83)
        Me.ButtonEnd.TabIndex = 23
        Me.ButtonEnd.Text = "Beenden"
        Me.ButtonEnd.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonEnd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonEnd.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold)
        Me.ButtonCancel.Image = My.Resources.Resources.Cancel_2_42
        Me.ButtonCancel.Location = New System.Drawing.Point(608, 3)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(115, 83)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Abbrechen"
        Me.ButtonCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonInstallation
        '
        Me.ButtonInstallation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ButtonInstallation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold)
        Me.ButtonInstallation.Image = My.Resources.Resources.Installing_Updates_42
        Me.ButtonInstallation.Location = New System.Drawing.Point(366, 3)
        Me.ButtonInstallation.Name = "ButtonInstallation"
        Me.ButtonInstallation.Size = New System.Drawing.Size(115, 83)
        Me.ButtonInstallation.TabIndex = 21
        Me.ButtonInstallation.Text = "Installieren"
        Me.ButtonInstallation.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonInstallation.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonInstallation.UseVisualStyleBackColor = True
        '
        'ButtonDownload
        '
        Me.ButtonDownload.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ButtonDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold)
        Me.ButtonDownload.Image = My.Resources.Resources.Download_From_Cloud_42
        Me.ButtonDownload.Location = New System.Drawing.Point(245, 3)
        Me.ButtonDownload.Name = "ButtonDownload"
        Me.ButtonDownload.Size = New System.Drawing.Size(115, 83)
        Me.ButtonDownload.TabIndex = 20
        Me.ButtonDownload.Text = "Herunterladen"
        Me.ButtonDownload.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonDownload.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonDownload.UseVisualStyleBackColor = True
        '
        'ButtonScan
        '
        Me.ButtonScan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ButtonScan.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold)
        Me.ButtonScan.Image = My.Resources.Resources.Put_in_Motion_42
        Me.ButtonScan.Location = New System.Drawing.Point(124, 3)
        Me.ButtonScan.Name = "ButtonScan"
        Me.ButtonScan.Size = New System.Drawing.Size(115, 83)
        Me.ButtonScan.TabIndex = 24
        Me.ButtonScan.Text = "Scan"
        Me.ButtonScan.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonScan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonScan.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonReleaseNotes, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonHelp, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(121, 89)
        Me.TableLayoutPanel2.TabIndex = 25
        '
        'ButtonReleaseNotes
        '
        Me.ButtonReleaseNotes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ButtonReleaseNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonReleaseNotes.Location = New System.Drawing.Point(3, 47)
        Me.ButtonReleaseNotes.Name = "ButtonReleaseNotes"
        Me.ButtonReleaseNotes.Size = New System.Drawing.Size(115, 39)
        Me.ButtonReleaseNotes.TabIndex = 21
        Me.ButtonReleaseNotes.Text = "Release Notes"
        Me.ButtonReleaseNotes.UseVisualStyleBackColor = True
        '
        'ButtonHelp
        '
        Me.ButtonHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ButtonHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ButtonHelp.Image = My.Resources.Resources.Help_21
        Me.ButtonHelp.Location = New System.Drawing.Point(3, 3)
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Size = New System.Drawing.Size(115, 38)
        Me.ButtonHelp.TabIndex = 20
        Me.ButtonHelp.Text = "Hilfe"
        Me.ButtonHelp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'CtlAction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.Name = "CtlAction"
        Me.Size = New System.Drawing.Size(848, 89)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonEnd As Button
    Friend WithEvents ButtonOpenFolder As Button
    Friend WithEvents ButtonInstallation As Button
    Friend WithEvents ButtonDownload As Button
    Friend WithEvents ButtonScan As Button
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents ButtonReleaseNotes As Button
    Friend WithEvents ButtonHelp As Button
End Class
