<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorReporter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.richtextMessage = New System.Windows.Forms.RichTextBox
        Me.btnAdditionalInfo = New System.Windows.Forms.Button
        Me.btnMiniDump = New System.Windows.Forms.Button
        Me.btnBug = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.lblErrorMessage = New System.Windows.Forms.Label
        Me.statusBar = New System.Windows.Forms.StatusStrip
        Me.statuslblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.statusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'richtextMessage
        '
        Me.richtextMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TableLayoutPanel2.SetColumnSpan(Me.richtextMessage, 2)
        Me.richtextMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.richtextMessage.Location = New System.Drawing.Point(13, 13)
        Me.richtextMessage.Name = "richtextMessage"
        Me.richtextMessage.ReadOnly = True
        Me.richtextMessage.Size = New System.Drawing.Size(566, 224)
        Me.richtextMessage.TabIndex = 4
        Me.richtextMessage.Text = ""
        '
        'btnAdditionalInfo
        '
        Me.btnAdditionalInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdditionalInfo.Location = New System.Drawing.Point(3, 32)
        Me.btnAdditionalInfo.Name = "btnAdditionalInfo"
        Me.btnAdditionalInfo.Size = New System.Drawing.Size(122, 23)
        Me.btnAdditionalInfo.TabIndex = 5
        Me.btnAdditionalInfo.Text = "&Additional Information"
        Me.btnAdditionalInfo.UseVisualStyleBackColor = True
        '
        'btnMiniDump
        '
        Me.btnMiniDump.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMiniDump.Location = New System.Drawing.Point(131, 3)
        Me.btnMiniDump.Name = "btnMiniDump"
        Me.btnMiniDump.Size = New System.Drawing.Size(122, 23)
        Me.btnMiniDump.TabIndex = 6
        Me.btnMiniDump.Text = "&MiniDump"
        Me.btnMiniDump.UseVisualStyleBackColor = True
        '
        'btnBug
        '
        Me.btnBug.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBug.Location = New System.Drawing.Point(3, 3)
        Me.btnBug.Name = "btnBug"
        Me.btnBug.Size = New System.Drawing.Size(122, 23)
        Me.btnBug.TabIndex = 7
        Me.btnBug.Text = "&Report Bug"
        Me.btnBug.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(131, 32)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(122, 23)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "&Close This Window"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.btnBug, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnMiniDump, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnClose, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAdditionalInfo, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(323, 243)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(256, 58)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.Controls.Add(Me.richtextMessage, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblErrorMessage, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.Padding = New System.Windows.Forms.Padding(10)
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(592, 336)
        Me.TableLayoutPanel2.TabIndex = 12
        '
        'lblErrorMessage
        '
        Me.lblErrorMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblErrorMessage.AutoSize = True
        Me.lblErrorMessage.Location = New System.Drawing.Point(13, 251)
        Me.lblErrorMessage.MaximumSize = New System.Drawing.Size(326, 53)
        Me.lblErrorMessage.MinimumSize = New System.Drawing.Size(0, 53)
        Me.lblErrorMessage.Name = "lblErrorMessage"
        Me.lblErrorMessage.Size = New System.Drawing.Size(75, 53)
        Me.lblErrorMessage.TabIndex = 8
        Me.lblErrorMessage.Text = "Error Message"
        Me.lblErrorMessage.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'statusBar
        '
        Me.statusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statuslblStatus})
        Me.statusBar.Location = New System.Drawing.Point(0, 314)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(592, 22)
        Me.statusBar.TabIndex = 13
        '
        'statuslblStatus
        '
        Me.statuslblStatus.Name = "statuslblStatus"
        Me.statuslblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'ErrorReporter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(592, 336)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Name = "ErrorReporter"
        Me.ShowIcon = False
        Me.Text = "Error Encountered"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.statusBar.ResumeLayout(False)
        Me.statusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents richtextMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents btnAdditionalInfo As System.Windows.Forms.Button
    Friend WithEvents btnMiniDump As System.Windows.Forms.Button
    Friend WithEvents btnBug As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblErrorMessage As System.Windows.Forms.Label
    Friend WithEvents statusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents statuslblStatus As System.Windows.Forms.ToolStripStatusLabel

End Class
