''' <summary>
''' Exercises Form1 against a real board whose port name comes from the BOARD environment variable,
''' driving the application's default Form1 instance. The constructor rewrites the INI before each
''' test, so every test starts from the same port setting.
''' </summary>
Public Class Form1Tests
    Private Ini As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "78kMon5.ini")
    Private Board As String = Environment.GetEnvironmentVariable("BOARD")

    Sub New()
        ' Only Name is written and no Baud key, so the form falls back to 9600, and the close test
        ' expects Baud=9600 appended.
        File.WriteAllText(Ini, "[Port]" & vbLf & "Name=" & Board & vbLf)
    End Sub

    <Fact>
    Sub Hex0WritesTwoDigits()
        ' 10 must come out as "0A", keeping the leading zero.
        Assert.Equal("0A", Hex0(10))
        Assert.Equal("FF", Hex0(255))
    End Sub

    <Fact>
    Sub LoadOpensIniPortAndCloseWritesIni()
        Dim f As Form1 = _78kMon5.My.MyProject.Forms.Form1
        f.Show()
        Assert.True(f.SerialPort1.IsOpen)
        Assert.Equal(Board, f.SerialPort1.PortName)
        f.Close()
        Assert.False(f.SerialPort1.IsOpen)
        Assert.Equal("[Port]" & vbLf & "Name=" & Board & vbLf & "Baud=9600" & vbLf, File.ReadAllText(Ini))
    End Sub

    <Fact>
    Sub WriteButtonsReachTheirRegisters()
        Dim f As Form1 = _78kMon5.My.MyProject.Forms.Form1
        Dim buttons = {f.Button1, f.Button2, f.Button3, f.Button4}
        Dim values = {"1A", "2B", "3C", "4D"}
        f.Show()
        For i = 0 To 3
            f.TextBox1.Text = values(i)
            buttons(i).PerformClick()
        Next
        ' Carriage-return-terminated dump commands are sent in button order, and the assertions
        ' expect each address followed by the value its button wrote, e.g. FF06 1A for Button1.
        f.SerialPort1.Write("dump ff06 1" & vbCr & "dump ff01 1" & vbCr & "dump ff21 1" & vbCr & "dump ff31 1" & vbCr)
        ' The pause gives the board time to answer before the reply is read in one go.
        Threading.Thread.Sleep(500)
        Dim reply As String = f.SerialPort1.ReadExisting
        f.Close()
        Assert.Contains("FF06 1A", reply)
        Assert.Contains("FF01 2B", reply)
        Assert.Contains("FF21 3C", reply)
        Assert.Contains("FF31 4D", reply)
    End Sub
End Class
