<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDemo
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
        Me.btnHandled = New System.Windows.Forms.Button
        Me.btnUnhandled = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnHandled
        '
        Me.btnHandled.Location = New System.Drawing.Point(71, 97)
        Me.btnHandled.Name = "btnHandled"
        Me.btnHandled.Size = New System.Drawing.Size(160, 23)
        Me.btnHandled.TabIndex = 0
        Me.btnHandled.Text = "Handled Exception"
        Me.btnHandled.UseVisualStyleBackColor = True
        '
        'btnUnhandled
        '
        Me.btnUnhandled.Location = New System.Drawing.Point(71, 126)
        Me.btnUnhandled.Name = "btnUnhandled"
        Me.btnUnhandled.Size = New System.Drawing.Size(160, 23)
        Me.btnUnhandled.TabIndex = 1
        Me.btnUnhandled.Text = "Unhandled Exception"
        Me.btnUnhandled.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.btnUnhandled)
        Me.Controls.Add(Me.btnHandled)
        Me.Name = "Form1"
        Me.Text = "Error Handling Demo"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnHandled As System.Windows.Forms.Button
    Friend WithEvents btnUnhandled As System.Windows.Forms.Button

End Class
