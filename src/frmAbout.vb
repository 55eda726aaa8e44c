''' <summary>
''' The About box: the program's name and version.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label_About As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button

    ''' <summary>
    ''' Builds the whole dialog in code, and takes the label text and the window title from the
    ''' assembly's product name and version.
    ''' </summary>
    Sub New()
        Me.Label_About = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Label_About.AutoSize = True
        Me.Label_About.Location = New System.Drawing.Point(12, 12)
        Me.Label_About.Text = My.Application.Info.ProductName & ControlChars.CrLf & "Version " & My.Application.Info.Version.ToString
        Me.Button_OK.Location = New System.Drawing.Point(100, 60)
        Me.Button_OK.Text = "OK"
        ' Setting AcceptButton makes Enter click OK, so Enter closes the dialog through the Click
        ' handler.
        Me.AcceptButton = Me.Button_OK
        Me.ClientSize = New System.Drawing.Size(190, 95)
        Me.Controls.Add(Me.Label_About)
        Me.Controls.Add(Me.Button_OK)
        ' A fixed dialog border with no maximize or minimize box keeps the hand-placed layout at
        ' its one size.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "About " & My.Application.Info.ProductName
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub

End Class
