' Sets the Windows clock from an NTP server. Time_adjustment_sub sends one 48-byte request over
' UDP and checks that the reply echoes its random transmit stamp. It then turns the reply's
' seconds since 1900 into a date nine hours ahead of UTC and passes it to SetSysTime. SetSysTime
' fills the SystemTime structure for the kernel32 SetLocalTime call.
Imports System.Runtime.InteropServices

Module Time_adjustment
    ' クライアント側で使用する場合

    <StructLayout(LayoutKind.Sequential)>
    Public Structure SystemTime
        ''' <summary>
        ''' Field order and Short sizes follow the Win32 SYSTEMTIME layout that SetLocalTime reads.
        ''' </summary>
        Public wYear As Short
        Public wMonth As Short
        Public wDayOfWeek As Short
        Public wDay As Short
        Public wHour As Short
        Public wMinute As Short
        Public wSecond As Short
        Public wMiliseconds As Short
    End Structure

    Declare Function SetLocalTime Lib "kernel32.dll" (ByRef sysTime As SystemTime) As Boolean

    Public Sub Time_adjustment_sub()
        Dim udp As System.Net.Sockets.UDPClient
        ' 割り当てられたポートを使うため、0を指定する。
        Dim localEP As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)
        udp = New System.Net.Sockets.UDPClient(localEP)

        Dim _timeserver As String = "time.windows.com"

        Dim ntpData(47) As Byte
        '設定に必要なデータをセットする
        ntpData(0) = &HB

        ' 送信タイムスタンプ欄に乱数を入れ、応答の Originate Timestamp と照合する
        Dim nonce(7) As Byte
        Using rng As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
            rng.GetBytes(nonce)
        End Using
        ' The nonce fills bytes 40 to 47, the transmit timestamp of the request; a matching reply
        ' copies it into bytes 24 to 31.
        Array.Copy(nonce, 0, ntpData, 40, nonce.Length)

        ' 接続先を固定し、サーバー以外からの応答を受け付けない
        udp.Connect(_timeserver, 123)

        '送信
        udp.Send(ntpData, ntpData.Length)
        ' A lost request or reply ends the wait after 5 s with an exception.
        udp.Client.ReceiveTimeout = 5000
        '受信
        Dim response As Byte() = udp.Receive(localEP)

        ' A short reply or a nonce mismatch ends the sub without touching the clock.
        If response Is Nothing OrElse response.Length < 48 Then
            Exit Sub
        End If
        For i As Integer = 0 To nonce.Length - 1
            If response(24 + i) <> nonce(i) Then
                Exit Sub
            End If
        Next

        Dim NtpTime As Long
        ' Bytes 40 to 43 are the big-endian whole seconds of the reply's transmit timestamp; the
        ' fraction in bytes 44 to 47 is not used.
        NtpTime = response(40) * (2 ^ 24)
        NtpTime += response(41) * (2 ^ 16)
        NtpTime += response(42) * (2 ^ 8)
        NtpTime += response(43)

        ' Splits the seconds into days, hours, minutes and seconds; for example, 90061 gives 1
        ' day, 1 hour, 1 minute and 1 second.
        Dim days As Long = NtpTime \ (24 * 60 * 60)
        NtpTime = NtpTime Mod (24 * 60 * 60)
        Dim hours As Long = NtpTime \ (60 * 60)
        NtpTime = NtpTime Mod (60 * 60)
        Dim minutes As Long = NtpTime \ 60
        NtpTime = NtpTime Mod 60
        Dim seconds As Long = NtpTime

        'NTPはUTC(協定世界時)1900/1/1 0:00 からの経過時間
        Dim ntptime_origin As Date = CDate("1900/01/01")

        ntptime_origin = ntptime_origin.AddDays(days)
        ntptime_origin = ntptime_origin.AddHours(hours)
        ntptime_origin = ntptime_origin.AddMinutes(minutes)
        ntptime_origin = ntptime_origin.AddSeconds(seconds)

        '日本時間にする
        ntptime_origin = ntptime_origin.AddHours(9)

        Trace.WriteLine(ntptime_origin)

        'システム時間変更
        SetSysTime(ntptime_origin)
    End Sub

    Private Sub SetSysTime(ByVal dtm As DateTime)
        Dim S1 As SystemTime
        S1 = New SystemTime
        '↓引数の日時をシステム時刻にセット
        S1.wYear = dtm.Year
        S1.wMonth = dtm.Month
        S1.wDay = dtm.Day
        S1.wHour = dtm.Hour
        S1.wMinute = dtm.Minute
        S1.wSecond = dtm.Second
        ' Millisecond is always 0 here, since the only caller builds its date from whole seconds.
        S1.wMiliseconds = dtm.Millisecond
        SetLocalTime(S1)
    End Sub

End Module
