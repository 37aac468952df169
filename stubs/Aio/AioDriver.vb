' Stand-in for the analog-input device and its driver, which can't be had on this machine.
' It simulates one device, AIO000: 16 bits, range 0 (±10 V), one channel. AioStartAiSync takes
' the stop count of samples at once: the DC level in volts from the environment variable
' AIO_STANDIN_VOLTS (0 when unset) plus Gaussian noise of about 2 LSB.
Imports System.Text

Public Module AioDriver

    ' エラーコード
    Const ERR_DEVICE_NAME As Integer = 10001
    Const ERR_ID As Integer = 10002
    Const ERR_RANGE As Integer = 10003
    Const ERR_STOP_TIMES As Integer = 10004
    Const ERR_NO_DATA As Integer = 10005
    Const ERR_CODE As Integer = 10006

    ' エラーコードに対するエラーメッセージ
    ReadOnly m_ErrorStrings As New Dictionary(Of Integer, String) From {
        {ERR_DEVICE_NAME, "デバイス名が正しくありません。"},
        {ERR_ID, "IDが正しくありません。"},
        {ERR_RANGE, "入力レンジが正しくありません。"},
        {ERR_STOP_TIMES, "標本数が正しくありません。"},
        {ERR_NO_DATA, "サンプリングデータがありません。"},
        {ERR_CODE, "エラーコードが正しくありません。"}}

    ' デバイスの状態
    Class Device
        Public StopTimes As Integer     ' 標本数
        Public Data() As Integer        ' サンプリングデータ
    End Class

    ReadOnly m_Devices As New Dictionary(Of Short, Device)
    Dim m_NextId As Short = 1
    ReadOnly m_Random As New Random(1)

    Public Function AioInit(ByVal DeviceName As String, ByRef Id As Short) As Integer
        If DeviceName <> "AIO000" Then Return ERR_DEVICE_NAME
        Id = m_NextId
        m_NextId += 1S
        m_Devices.Add(Id, New Device)
        Return 0
    End Function

    Public Function AioExit(ByVal Id As Short) As Integer
        If Not m_Devices.Remove(Id) Then Return ERR_ID
        Return 0
    End Function

    Public Function AioResetProcess(ByVal Id As Short) As Integer
        If Not m_Devices.ContainsKey(Id) Then Return ERR_ID
        m_Devices(Id).Data = Nothing
        Return 0
    End Function

    Public Function AioResetDevice(ByVal Id As Short) As Integer
        If Not m_Devices.ContainsKey(Id) Then Return ERR_ID
        m_Devices(Id) = New Device
        Return 0
    End Function

    Public Function AioSetAiRange(ByVal Id As Short, ByVal Channel As Short, ByVal Range As Short) As Integer
        If Not m_Devices.ContainsKey(Id) Then Return ERR_ID
        If Range <> 0 Then Return ERR_RANGE
        Return 0
    End Function

    Public Function AioSetAiChannels(ByVal Id As Short, ByVal Channels As Short) As Integer
        If Not m_Devices.ContainsKey(Id) Then Return ERR_ID
        Return 0
    End Function

    ''' <summary>
    ''' Clock is only checked for a known Id and then dropped, and AioStartAiSync fills every sample
    ''' at once, whereas a real device takes its samples one sampling period apart.
    ''' </summary>
    Public Function AioSetAiSamplingClock(ByVal Id As Short, ByVal Clock As Single) As Integer
        If Not m_Devices.ContainsKey(Id) Then Return ERR_ID
        Return 0
    End Function

    Public Function AioSetAiStopTimes(ByVal Id As Short, ByVal StopTimes As Integer) As Integer
        If Not m_Devices.ContainsKey(Id) Then Return ERR_ID
        If StopTimes < 1 Then Return ERR_STOP_TIMES
        m_Devices(Id).StopTimes = StopTimes
        Return 0
    End Function

    Public Function AioStartAiSync(ByVal Id As Short, ByVal TimeOut As Integer) As Integer
        If Not m_Devices.ContainsKey(Id) Then Return ERR_ID
        Dim Dev As Device = m_Devices(Id)
        Dim Volts As Double = Val(Environment.GetEnvironmentVariable("AIO_STANDIN_VOLTS"))
        Dim Noise As Double
        Dim i As Integer

        ReDim Dev.Data(Dev.StopTimes - 1)
        For i = 0 To Dev.StopTimes - 1
            ' 標準偏差 2 LSB の正規分布ノイズ (Box-Muller)
            Noise = 2 * Math.Sqrt(-2 * Math.Log(1 - m_Random.NextDouble())) * Math.Cos(2 * Math.PI * m_Random.NextDouble())
            Dev.Data(i) = CInt(Math.Max(0, Math.Min(65535, Math.Round((Volts + 10) / 20 * 65536 + Noise))))
        Next i
        Return 0
    End Function

    Public Function AioGetAiSamplingCount(ByVal Id As Short, ByRef Count As Integer) As Integer
        If Not m_Devices.ContainsKey(Id) Then Return ERR_ID
        Dim Data() As Integer = m_Devices(Id).Data
        Count = If(Data Is Nothing, 0, Data.Length)
        Return 0
    End Function

    Public Function AioGetAiSamplingData(ByVal Id As Short, ByRef Count As Integer, ByVal Data() As Integer) As Integer
        If Not m_Devices.ContainsKey(Id) Then Return ERR_ID
        Dim Sampled() As Integer = m_Devices(Id).Data
        If Sampled Is Nothing Then Return ERR_NO_DATA
        Count = Math.Min(Count, Sampled.Length)
        Array.Copy(Sampled, Data, Count)
        Return 0
    End Function

    Public Function AioGetAiResolution(ByVal Id As Short, ByRef Resolution As Short) As Integer
        If Not m_Devices.ContainsKey(Id) Then Return ERR_ID
        Resolution = 16
        Return 0
    End Function

    Public Function AioGetErrorString(ByVal ErrorCode As Integer, ByVal ErrorString As StringBuilder) As Integer
        If Not m_ErrorStrings.ContainsKey(ErrorCode) Then Return ERR_CODE
        ErrorString.Append(m_ErrorStrings(ErrorCode))
        Return 0
    End Function

End Module
