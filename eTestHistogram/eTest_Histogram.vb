' Drives one analog input channel of a data-acquisition device from a form. One button opens and
' configures the device. Another samples a set number of points, computes statistics, and builds a
' histogram of each sample's offset from a target value, which is drawn as a bar chart and saved
' to CSV. The device ID and settings live in fields shared by the handlers, so initialization must
' succeed before acquisition.
Imports System.Text

Public Class eTest_Histogram

    ' パラメータ定義
    Dim m_Id As Short            ' デバイスＩＤ
    Dim m_DeviceName As String   ' デバイス名
    Dim m_Channel As Short       ' 入力チャネル番号
    Dim m_Clock As Single        ' サンプリング周期
    Dim m_Range As Short         ' 入力レンジ
    Dim m_Samples As Integer     ' 標本数
    Dim m_Target As Single       ' 目標値
    Dim m_Limit As Single        ' 解析範囲

    ' 結果定義
    Dim m_TargetBin As Integer   ' 目標値ビン
    Dim m_Average As Single      ' 平均値
    Dim m_SD As Single           ' 標準偏差
    Dim m_Max As Integer         ' 最大値
    Dim m_Min As Integer         ' 最小値
    Dim m_Total As Long          ' 合計値


    ''' <summary>
    ''' Sets defaults: channel 0, range code 0, clock 100, 1000 samples, target 0, limit 5. Only the
    ''' name, target, samples and limit are shown for editing; channel, range and clock stay fixed.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_DeviceName = "AIO000"
        m_Channel = 0
        m_Clock = 100
        m_Range = 0
        m_Target = 0
        m_Samples = 1000
        m_Limit = 5

        TextDevice.Text = m_DeviceName
        TextTarget.Text = m_Target
        TextSamples.Text = m_Samples
        TextLimit.Text = m_Limit
    End Sub

    Private Sub ButtonInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonInit.Click

        ' TextBoxのデータ表示域のクリア
        TextInf.Text = ""
        ' デバイス名を取得
        m_DeviceName = TextDevice.Text

        ' 初期化処理を行う
        Dim Err As Integer
        ' AioInit fills m_Id, which every later Aio call uses. Each step below returns a nonzero
        ' code on failure, and the first failure is reported and ends the sequence, leaving later
        ' settings unapplied.
        Err = AioInit(m_DeviceName, m_Id)
        If Err <> 0 Then
            ' 初期化処理でエラー発生のときはエラー処理関数へ飛ぶ
            ErrorHandler("AioInit", Err)
            Exit Sub
        End If

        ' デバイスをリセットする
        Err = AioResetProcess(m_Id)
        If Err <> 0 Then
            ' リセットでエラー発生のときエラー処理関数へ飛ぶ
            ErrorHandler("AioResetProcess", Err)
            Exit Sub
        End If
        Err = AioResetDevice(m_Id)
        If Err <> 0 Then
            ' リセットでエラー発生のときエラー処理関数へ飛ぶ
            ErrorHandler("AioResetDevice", Err)
            Exit Sub
        End If

        ' 入力レンジを設定する
        Err = AioSetAiRange(m_Id, m_Channel, m_Range)
        If Err <> 0 Then
            ErrorHandler("AioSetAiRange", Err)
            Exit Sub
        End If

        ' サンプリングチャネル数の設定
        Err = AioSetAiChannels(m_Id, 1)
        If Err <> 0 Then
            ' サンプリングチャネル数の設定でエラー発生のときエラー処理関数へ飛ぶ
            ErrorHandler("AioSetAiChannels", Err)
            Exit Sub
        End If

        ' サンプリングクロックを設定する
        Err = AioSetAiSamplingClock(m_Id, m_Clock)
        If Err <> 0 Then
            ' クロック設定でエラー発生のときエラー処理関数へ飛ぶ
            ErrorHandler("AioSetAiSamplingClock", Err)
            Exit Sub
        End If

        ' 初期化処理が正常終了
        TextInf.Text = "デバイス" & m_DeviceName & _
                       "の初期化処理が正常終了しました。" & vbCrLf

    End Sub

    Private Sub ButtonStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click

        Dim Err As Integer
        Dim BufferData() As Integer
        Dim Data As Object = Nothing
        Dim Resolution As Short
        Dim SampledData As Integer
        Dim i As Integer

        ' 収集開始のメッセージ表示
        TextInf.Text = "収集を開始します。" & vbCrLf
        Me.Update()

        ' TextBoxにあるデータを取り込む
        Try
            ' The text is converted implicitly, so a non-numeric entry throws and aborts before
            ' the device is touched. CInt rounds the limit to a whole number, so the bin count
            ' 2·limit+1 below is an odd integer.
            m_Samples = TextSamples.Text
            m_Target = TextTarget.Text
            m_Limit = CInt(TextLimit.Text)

        Catch EX As Exception
            ' エラー時の処理を記述
            MsgBox(EX.Message, , "エラー")
            Exit Sub
        End Try

        ' 標本数を設定する
        Err = AioSetAiStopTimes(m_Id, m_Samples)
        If Err <> 0 Then
            ' 標本数設定関数でエラー発生のときエラー処理関数へ飛ぶ
            ErrorHandler("AioSetAiStopTimes", Err)
            Exit Sub
        End If

        ' サンプリング開始（同期方式）
        Err = AioStartAiSync(m_Id, 0)
        If Err <> 0 Then
            ErrorHandler("AioStartAiSync", Err)
            Exit Sub
        End If

        ' サンプリングカウント数を取得する
        Err = AioGetAiSamplingCount(m_Id, SampledData)
        If Err <> 0 Then
            ' サンプリングカウント取得関数でエラー発生のときエラー処理関数へ飛ぶ
            ErrorHandler("AioGetAiSamplingCount", Err)
            Exit Sub
        End If

        ' データバッファを確保する
        ReDim BufferData(SampledData)
        If BufferData Is Nothing Then
            ' データバッファ確保失敗
            TextInf.Text = "データ保存用配列の確保ができません。"
            Exit Sub
        End If

        ' サンプリングデータを読込む
        Err = AioGetAiSamplingData(m_Id, SampledData, BufferData)
        If Err <> 0 Then
            ' サンプリングデータでエラー発生のときエラー処理関数へ飛ぶ
            ErrorHandler("AioGetAiSamplingData", Err)
            Exit Sub
        End If

        ' 統計処理
        Data = Nothing
        ' Data refers to the same array as BufferData, not a copy, so the offset loop below
        ' changes what the second SetDataValue receives. Parentheses around the argument force it
        ' to be passed by value.
        Data = BufferData
        AxAcxSPC1.DataPointNumber = SampledData
        AxAcxSPC1.SetDataValue((Data))

        ' 統計データの取得
        m_Average = AxAcxSPC1.GetAverageData()
        m_SD = AxAcxSPC1.GetStdDevData()
        m_Max = AxAcxSPC1.GetMaximumData()
        m_Min = AxAcxSPC1.GetMinimumData()
        m_Total = AxAcxSPC1.GetSumData()

        ' ラベルを解析結果に書き込み
        LabelAverage.Text = m_Average
        LabelSD.Text = m_SD
        LabelMax.Text = m_Max
        LabelMin.Text = m_Min
        LabelTotal.Text = m_Total

        ' 分解能を取得する
        Err = AioGetAiResolution(m_Id, Resolution)
        If Err <> 0 Then
            ' 分解能取得関数でエラー発生のときエラー処理関数へ飛ぶ
            ErrorHandler("AioGetAiResolution", Err)
            Exit Sub
        End If

        ' 目標値をビン変換する
        m_TargetBin = VoltToBinary(10, -10, Resolution, m_Target)
        LabelTargetBin.Text = m_TargetBin

        ' 取得データをヒストグラム用のデータに変換
        For i = 0 To (SampledData - 1)
            ' Each sample becomes its signed distance from the target; for example, raw 2050 with
            ' target bin 2048 gives 2.
            BufferData(i) = BufferData(i) - m_TargetBin
        Next i

        ' ヒストグラム処理
        AxAcxSPC1.SetDataValue((Data))
        ' 2·limit+1 bins span -limit to +limit, so a limit of 5 gives 11 bins covering -5 to 5.
        AxAcxSPC1.SeparateNumber = CShort(m_Limit * 2 + 1)
        AxAcxSPC1.MaximumRange = m_Limit
        AxAcxSPC1.MinimumRange = -m_Limit

        ' ヒストグラムデータの取得
        Data = Nothing
        AxAcxSPC1.GetHistogramDataEx(Data)

        ' ヒストグラムの表示
        AxAcxBar1.DataMaximumRange = CSng(SampledData)
        AxAcxBar1.BarNumber = CShort(m_Limit * 2 + 1)
        AxAcxBar1.ItemMinimumRange = -m_Limit
        AxAcxBar1.ItemMaximumRange = m_Limit
        AxAcxBar1.DisplayData((Data))

        ' ファイルへの保存
        AxAcxLog1.FileName = "eTest_Histogram.csv"
        AxAcxLog1.BlockDataColumn = 1
        AxAcxLog1.BlockDataCount = CInt(m_Limit * 2 + 1)
        AxAcxLog1.Start()
        AxAcxLog1.WriteBlockData((Data))
        AxAcxLog1.Stop()

        ' メッセージ表示
        TextInf.Text += "データ取得と解析が完了しました。" & vbCrLf
        Me.Update()

    End Sub

    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click

        ' 終了処理
        AioExit(m_Id)
        End

    End Sub

    Private Sub ErrorHandler(ByVal FuncName As String, ByVal RetCode As Integer)

        ' エラーメッセージ取得用変数
        Dim Buffer As New StringBuilder("", 256)

        ' エラーコードに対するエラーメッセージ文字列を取得
        AioGetErrorString(RetCode, Buffer)

        ' エラーメッセージ表示
        Me.TextInf.Text += "関数" & FuncName & "でエラーが発生しました。" & vbCrLf
        Me.TextInf.Text += "エラーコード：" & RetCode & vbCrLf
        Me.TextInf.Text += "エラー内容：" & Buffer.ToString & vbCrLf

    End Sub

End Class
