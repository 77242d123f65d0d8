''' <summary>
''' Connects a form to a serial board: loading opens the port named in an INI file beside the
''' executable, and closing shuts the port and writes the name and speed back. Four buttons read
''' TextBox1 as hexadecimal and pass the number to P6, P1, PM1 or PU1, Button5 shows P1R's result
''' through Hex0 in Label1, and text arriving on the port is appended to TextBox2.
''' </summary>
Public Class Form1

    '設定ファイル(プログラムと同じフォルダ)
    Private Ini As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "78kMon5.ini")

    '起動時、設定ファイルのポート名と通信速度でポートを開く
    Private Sub Form1_Load() Handles MyBase.Load
        Dim name As New Text.StringBuilder(256)
        ' A missing key or file yields "COM1"; the 256-character buffer caps the name read back.
        GetPrivateProfileString("Port", "Name", "COM1", name, name.Capacity, Ini)
        SerialPort1.PortName = name.ToString
        ' A missing Baud key falls back to 9600.
        SerialPort1.BaudRate = GetPrivateProfileInt("Port", "Baud", 9600, Ini)
        Try
            SerialPort1.Open()
        Catch ex As Exception
            ' A failed open is only reported, so the form still appears with the port closed.
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '終了時、ポートを閉じて設定を書き込む
    Private Sub Form1_FormClosed() Handles Me.FormClosed
        SerialPort1.Close()
        ' Because the values are written back here, a Baud key absent at start is added on close,
        ' e.g. Baud=9600.
        WritePrivateProfileString("Port", "Name", SerialPort1.PortName, Ini)
        WritePrivateProfileString("Port", "Baud", SerialPort1.BaudRate, Ini)
    End Sub

    Private Sub Button1_Click() Handles Button1.Click
        ' The "&h" prefix makes Val read the box as hexadecimal, so "1A" passes 26 and an empty
        ' box passes 0.
        P6(Val("&h" & TextBox1.Text))
    End Sub

    Private Sub Button2_Click() Handles Button2.Click
        P1(Val("&h" & TextBox1.Text))
    End Sub

    Private Sub Button3_Click() Handles Button3.Click
        PM1(Val("&h" & TextBox1.Text))
    End Sub

    Private Sub Button4_Click() Handles Button4.Click
        PU1(Val("&h" & TextBox1.Text))
    End Sub

    Private Sub Button5_Click() Handles Button5.Click
        Label1.Text = Hex0(P1R())
    End Sub

    '受信データ(エコーと応答)を表示する
    Private Sub SerialPort1_DataReceived() Handles SerialPort1.DataReceived
        Dim s As String = SerialPort1.ReadExisting
        ' DataReceived is raised off the UI thread, so the append is marshalled onto the form
        ' through Invoke.
        Invoke(Sub() TextBox2.AppendText(s))
    End Sub
End Class
