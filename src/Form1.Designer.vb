<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits Form

    Private Sub InitializeComponent()
        Me.SerialPort1 = New IO.Ports.SerialPort()
        Me.TextBox1 = New TextBox()
        Me.Button1 = New Button()
        Me.Button2 = New Button()
        Me.Button3 = New Button()
        Me.Button4 = New Button()
        Me.Button5 = New Button()
        Me.Label1 = New Label()
        Me.TextBox2 = New TextBox()
        Me.TextBox1.Location = New Point(12, 12)
        Me.Button1.Location = New Point(12, 40)
        Me.Button1.Size = New Size(130, 25)
        Me.Button1.Text = "7セグ (P6)"
        Me.Button2.Location = New Point(12, 70)
        Me.Button2.Size = New Size(130, 25)
        Me.Button2.Text = "ポート1 (P1)"
        Me.Button3.Location = New Point(12, 100)
        Me.Button3.Size = New Size(130, 25)
        Me.Button3.Text = "LEDデータ (PM1)"
        Me.Button4.Location = New Point(12, 130)
        Me.Button4.Size = New Size(130, 25)
        Me.Button4.Text = "LEDプルアップ (PU1)"
        Me.Button5.Location = New Point(12, 160)
        Me.Button5.Size = New Size(130, 25)
        Me.Button5.Text = "ボタン読込み (P1)"
        Me.Label1.Location = New Point(150, 165)
        Me.TextBox2.Location = New Point(150, 12)
        Me.TextBox2.Multiline = True
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.ScrollBars = ScrollBars.Vertical
        Me.TextBox2.Size = New Size(220, 140)
        Me.ClientSize = New Size(384, 200)
        Me.Controls.AddRange(New Control() {Me.TextBox1, Me.Button1, Me.Button2, _
            Me.Button3, Me.Button4, Me.Button5, Me.Label1, Me.TextBox2})
        Me.Text = "78K0 モニタ"
    End Sub

    Friend WithEvents SerialPort1 As IO.Ports.SerialPort
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox2 As TextBox
End Class
