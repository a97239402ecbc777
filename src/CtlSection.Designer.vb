<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlSection
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            ' Reduce spam in subsection change logfile by unregistering from the global events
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
        Me.SectionExpander = New System.Windows.Forms.PictureBox()
        Me.SectionName = New System.Windows.Forms.Label()
        Me.SectionCheckbox = New System.Windows.Forms.CheckBox()
        Me.TableLayout = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.SectionExpander, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'SectionExpander
        '
        Me.SectionExpander.Location = New System.Drawing.Point(12, 3)
        Me.SectionExpander.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.SectionExpander.Name = "SectionExpander"
        Me.SectionExpander.Size = New System.Drawing.Size(25, 25)
        Me.SectionExpander.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SectionExpander.TabIndex = 5
        Me.SectionExpander.TabStop = False
        '
        'SectionName
        '
        Me.SectionName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SectionName.AutoEllipsis = True
        Me.SectionName.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SectionName.Location = New System.Drawing.Point(41, 4)
        Me.SectionName.Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.SectionName.Name = "SectionName"
        Me.SectionName.Size = New System.Drawing.Size(648, 24)
        Me.SectionName.TabIndex = 4
        Me.SectionName.Text = "SectionName"
        Me.SectionName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SectionCheckbox
        '
        Me.SectionCheckbox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SectionCheckbox.AutoSize = True
        Me.SectionCheckbox.BackColor = System.Drawing.Color.Transparent
        Me.SectionCheckbox.Location = New System.Drawing.Point(692, 3)
        Me.SectionCheckbox.Name = "SectionCheckbox"
        Me.SectionCheckbox.Size = New System.Drawing.Size(15, 33)
        Me.SectionCheckbox.TabIndex = 6
        Me.SectionCheckbox.UseVisualStyleBackColor = False
        '
        'TableLayout
        '
        Me.TableLayout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayout.ColumnCount = 3
        Me.TableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayout.Controls.Add(Me.SectionExpander, 0, 0)
        Me.TableLayout.Controls.Add(Me.SectionCheckbox, 2, 0)
        Me.TableLayout.Controls.Add(Me.SectionName, 1, 0)
        Me.TableLayout.Location = New System.Drawing.Point(3, -1)
        Me.TableLayout.Margin = New System.Windows.Forms.Padding(3, 15, 3, 3)
        Me.TableLayout.Name = "TableLayout"
        Me.TableLayout.RowCount = 1
        Me.TableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayout.Size = New System.Drawing.Size(730, 39)
        Me.TableLayout.TabIndex = 7
        '
        'CtlSection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TableLayout)
        Me.DoubleBuffered = True
        Me.Name = "CtlSection"
        Me.Size = New System.Drawing.Size(732, 39)
        CType(Me.SectionExpander, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayout.ResumeLayout(False)
        Me.TableLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SectionExpander As System.Windows.Forms.PictureBox
    Friend WithEvents SectionName As System.Windows.Forms.Label
    Friend WithEvents SectionCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayout As System.Windows.Forms.TableLayoutPanel

End Class
