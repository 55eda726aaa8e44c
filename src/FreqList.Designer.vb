<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FreqList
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGridView_List = New System.Windows.Forms.DataGridView()
        Me.SeqLabel = New System.Windows.Forms.Label()
        Me.TextBox_Seq = New System.Windows.Forms.TextBox()
        Me.DirectionLabel = New System.Windows.Forms.Label()
        Me.ComboBox_ListDir = New System.Windows.Forms.ComboBox()
        Me.GenerationLabel = New System.Windows.Forms.Label()
        Me.ComboBox_ListGen = New System.Windows.Forms.ComboBox()
        Me.CountLabel = New System.Windows.Forms.Label()
        Me.TextBox_ListCount = New System.Windows.Forms.TextBox()
        Me.Label_Warning = New System.Windows.Forms.Label()
        CType(Me.DataGridView_List, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView_List
        '
        Me.DataGridView_List.AllowUserToAddRows = False
        Me.DataGridView_List.ColumnCount = 5
        Me.DataGridView_List.Columns(0).HeaderText = "#"
        Me.DataGridView_List.Columns(1).HeaderText = "Frequency [MHz]"
        Me.DataGridView_List.Columns(2).HeaderText = "Power [dBm]"
        Me.DataGridView_List.Columns(3).HeaderText = "Output"
        Me.DataGridView_List.Columns(4).HeaderText = "Dwell [Seconds]"
        Me.DataGridView_List.Location = New System.Drawing.Point(3, 3)
        Me.DataGridView_List.Name = "DataGridView_List"
        Me.DataGridView_List.ReadOnly = True
        Me.DataGridView_List.RowHeadersVisible = False
        Me.DataGridView_List.Size = New System.Drawing.Size(520, 250)
        Me.DataGridView_List.TabIndex = 0
        '
        'SeqLabel
        '
        Me.SeqLabel.AutoSize = True
        Me.SeqLabel.Location = New System.Drawing.Point(3, 262)
        Me.SeqLabel.Name = "SeqLabel"
        Me.SeqLabel.Text = "Sequence"
        '
        'TextBox_Seq
        '
        Me.TextBox_Seq.Location = New System.Drawing.Point(80, 259)
        Me.TextBox_Seq.Name = "TextBox_Seq"
        Me.TextBox_Seq.ReadOnly = True
        Me.TextBox_Seq.Size = New System.Drawing.Size(443, 21)
        Me.TextBox_Seq.TabIndex = 1
        '
        'DirectionLabel
        '
        Me.DirectionLabel.AutoSize = True
        Me.DirectionLabel.Location = New System.Drawing.Point(3, 292)
        Me.DirectionLabel.Name = "DirectionLabel"
        Me.DirectionLabel.Text = "Direction"
        '
        'ComboBox_ListDir
        '
        Me.ComboBox_ListDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_ListDir.Items.AddRange(New Object() {"UP", "DOWN"})
        Me.ComboBox_ListDir.Location = New System.Drawing.Point(80, 289)
        Me.ComboBox_ListDir.Name = "ComboBox_ListDir"
        Me.ComboBox_ListDir.Size = New System.Drawing.Size(80, 23)
        Me.ComboBox_ListDir.TabIndex = 2
        '
        'GenerationLabel
        '
        Me.GenerationLabel.AutoSize = True
        Me.GenerationLabel.Location = New System.Drawing.Point(170, 292)
        Me.GenerationLabel.Name = "GenerationLabel"
        Me.GenerationLabel.Text = "Generation"
        '
        'ComboBox_ListGen
        '
        Me.ComboBox_ListGen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_ListGen.Items.AddRange(New Object() {"SEQ", "DSEQ"})
        Me.ComboBox_ListGen.Location = New System.Drawing.Point(245, 289)
        Me.ComboBox_ListGen.Name = "ComboBox_ListGen"
        Me.ComboBox_ListGen.Size = New System.Drawing.Size(80, 23)
        Me.ComboBox_ListGen.TabIndex = 3
        '
        'CountLabel
        '
        Me.CountLabel.AutoSize = True
        Me.CountLabel.Location = New System.Drawing.Point(340, 292)
        Me.CountLabel.Name = "CountLabel"
        Me.CountLabel.Text = "Count"
        '
        'TextBox_ListCount
        '
        Me.TextBox_ListCount.Location = New System.Drawing.Point(390, 289)
        Me.TextBox_ListCount.Name = "TextBox_ListCount"
        Me.TextBox_ListCount.Size = New System.Drawing.Size(133, 21)
        Me.TextBox_ListCount.TabIndex = 4
        Me.TextBox_ListCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label_Warning
        '
        Me.Label_Warning.AutoSize = True
        Me.Label_Warning.ForeColor = System.Drawing.Color.Red
        Me.Label_Warning.Location = New System.Drawing.Point(3, 322)
        Me.Label_Warning.Name = "Label_Warning"
        Me.Label_Warning.Text = "A list sweep is running: the list settings are locked."
        Me.Label_Warning.Visible = False
        '
        'FreqList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(526, 345)
        Me.Controls.Add(Me.DataGridView_List)
        Me.Controls.Add(Me.SeqLabel)
        Me.Controls.Add(Me.TextBox_Seq)
        Me.Controls.Add(Me.DirectionLabel)
        Me.Controls.Add(Me.ComboBox_ListDir)
        Me.Controls.Add(Me.GenerationLabel)
        Me.Controls.Add(Me.ComboBox_ListGen)
        Me.Controls.Add(Me.CountLabel)
        Me.Controls.Add(Me.TextBox_ListCount)
        Me.Controls.Add(Me.Label_Warning)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FreqList"
        Me.Text = "List Mode"
        CType(Me.DataGridView_List, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView_List As System.Windows.Forms.DataGridView
    Friend WithEvents SeqLabel As System.Windows.Forms.Label
    Friend WithEvents TextBox_Seq As System.Windows.Forms.TextBox
    Friend WithEvents DirectionLabel As System.Windows.Forms.Label
    Friend WithEvents ComboBox_ListDir As System.Windows.Forms.ComboBox
    Friend WithEvents GenerationLabel As System.Windows.Forms.Label
    Friend WithEvents ComboBox_ListGen As System.Windows.Forms.ComboBox
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents TextBox_ListCount As System.Windows.Forms.TextBox
    Friend WithEvents Label_Warning As System.Windows.Forms.Label
End Class
