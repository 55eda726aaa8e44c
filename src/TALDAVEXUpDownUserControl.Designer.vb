<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TALDAVEXUpDown
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.TextField_1 = New System.Windows.Forms.TextBox
        Me.DownButton = New System.Windows.Forms.Button
        Me.UpButton = New System.Windows.Forms.Button
        Me.UpButtonTimer = New System.Windows.Forms.Timer(Me.components)
        Me.DownButtonTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'TextField_1
        '
        Me.TextField_1.Location = New System.Drawing.Point(3, 8)
        Me.TextField_1.Name = "TextField_1"
        Me.TextField_1.Size = New System.Drawing.Size(84, 21)
        Me.TextField_1.TabIndex = 0
        Me.TextField_1.Text = "1"
        Me.TextField_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DownButton
        '
        Me.DownButton.Image = My.Resources.Resources.TALDAVEXDownButton
        Me.DownButton.Location = New System.Drawing.Point(87, 19)
        Me.DownButton.Name = "DownButton"
        Me.DownButton.Size = New System.Drawing.Size(19, 19)
        Me.DownButton.TabIndex = 2
        Me.DownButton.UseVisualStyleBackColor = True
        '
        'UpButton
        '
        Me.UpButton.Image = My.Resources.Resources.TALDAVEXUpButton
        Me.UpButton.Location = New System.Drawing.Point(87, 3)
        Me.UpButton.Name = "UpButton"
        Me.UpButton.Size = New System.Drawing.Size(19, 19)
        Me.UpButton.TabIndex = 1
        Me.UpButton.UseVisualStyleBackColor = True
        '
        'UpButtonTimer
        '
        Me.UpButtonTimer.Interval = 500
        '
        'DownButtonTimer
        '
        Me.DownButtonTimer.Interval = 500
        '
        'TALDAVEXUpDown
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DownButton)
        Me.Controls.Add(Me.UpButton)
        Me.Controls.Add(Me.TextField_1)
        Me.Enabled = False
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "TALDAVEXUpDown"
        Me.Size = New System.Drawing.Size(109, 42)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextField_1 As System.Windows.Forms.TextBox
    Friend WithEvents UpButton As System.Windows.Forms.Button
    Friend WithEvents DownButton As System.Windows.Forms.Button
    Friend WithEvents UpButtonTimer As System.Windows.Forms.Timer
    Friend WithEvents DownButtonTimer As System.Windows.Forms.Timer

End Class
