' Controls an external device by sending text commands through Form1.SerialPort1. Each write
' routine sends "wr", a fixed register address and the value in hex without leading zeros, ending
' with a carriage return. A failed send shows a message box rather than raising an error. P1R
' sends a "dump" request, polls the port until the reply stops growing, copies the reply into the
' shared RDat buffer and reads the port value from two of its hex characters. The module also
' declares the Win32 INI-file profile functions.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Text
Module Module1

    Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" (ByVal lpAppName As String, _
    ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" _
                    (ByVal lpAppName As String, _
                     ByVal lpKeyName As String, _
                     ByVal lpDefault As String, _
                     ByVal lpReturnedString As StringBuilder, _
                     ByVal nSize As Integer, _
                     ByVal lpFileName As String) As Integer

    Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" _
                (ByVal lpAppName As String, _
                ByVal lpKeyName As String, _
                ByVal nDefault As Integer, _
                ByVal lpFileName As String) As Integer

    '戻り値用パラメータ(ポートから読み込むデータ)
    Public RDat(4096) As Byte

    'ポート6への書き込み
    '7セグへの出力
    Sub P6(ByVal dat As Integer)
        ' For dat = 200, Hex gives "C8", so the text sent is "wr ff06 C8" followed by vbCr.
        Dim msg As String = "wr ff06 " & Hex(dat) & vbCr

        Try
            Form1.SerialPort1.Write(msg)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    'ポート1への書き込み
    Sub P1(ByVal dat As Integer)
        Dim msg As String = "wr ff01 " & Hex(dat) & vbCr

        Try
            Form1.SerialPort1.Write(msg)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    'ポートモード1への書き込み
    '5*5LED出力(データ)
    Sub PM1(ByVal dat As Integer)
        Dim msg As String = "wr ff21 " & Hex(dat) & vbCr

        Try
            Form1.SerialPort1.Write(msg)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    'プルアップ抵抗オプション1への書き込み
    '5*5LED出力(プルアップ設定)
    Sub PU1(ByVal dat As Integer)
        Dim msg As String = "wr ff31 " & Hex(dat) & vbCr


        Try
            Form1.SerialPort1.Write(msg)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    'ポート1の読込み(サブルーチンではなく関数です。)
    '5*5LEDボタン入力
    Function P1R() As Integer
        Dim msg As String = "dump ff01 1" & vbCr

        ' リードするとき、データが入っていなければ止ってしまう。
        ' このため、受信する必要のないときには、受信しない設定にし、
        ' 受信するときに受信する設定にしている。
        Form1.SerialPort1.ReceivedBytesThreshold = 1000
        Try
            Form1.SerialPort1.Write(msg)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Dim i As Integer
        Try

            'データの入力を待つ
            Dim RLen As Integer '受信済みのバイト数
            ' The one-second deadline starts after the dump command has been written.
            Dim LimitTime As Date = Now.AddSeconds(1)
            ' The reply counts as complete once its 20th character has come and BytesToRead is
            ' unchanged across a 2 ms sleep; with no reply, the wait ends after 1 s.
            Do While True
                RLen = Form1.SerialPort1.BytesToRead
                Thread.Sleep(2)
                If (RLen >= 20 Or Now > LimitTime) And RLen = Form1.SerialPort1.BytesToRead Then Exit Do
            Loop
            ' Received bytes overwrite RDat starting at index 0, so the buffer holds this call's
            ' reply. Characters 19 and 20 of that reply are the hex value: if they are "3" and
            ' "F", Val("&h3F") makes P1R return 63.
            For i = 0 To RLen - 1
                RDat(i) = Form1.SerialPort1.ReadByte
            Next i
        Catch ex As Exception
        End Try
        ' 受信する設定に
        Form1.SerialPort1.ReceivedBytesThreshold = 1
        '受信データの19文字目と20文字目(16進2桁)を取得する
        P1R = Val("&h" & Chr(RDat(18)) & Chr(RDat(19)))
    End Function

    ' 16進数表現を２桁にする
    Function Hex0(ByVal Num As Byte) As String
        ' Hex drops leading zeros, so Num = 10 gives "A", which is padded to "0A". Num = 171 gives
        ' "AB" and is returned unchanged.
        Select Case Num
            Case Is < 16
                Hex0 = "0" & Hex(Num)
            Case Else
                Hex0 = Hex(Num)
        End Select
    End Function

End Module
