Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Drives the form as the program joins it: shown under Xvfb, its buttons pressed with
''' PerformClick, in a folder of the test's own for the CSV file.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own random temporary folder
    ''' and its own form.
    ''' </summary>
    ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Global. is needed because the form class shares its name with its namespace, so
    ''' eTest_Histogram.eTest_Histogram names the class from the root.
    ''' </summary>
    ReadOnly m_Form As New Global.eTest_Histogram.eTest_Histogram

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
        ' The current directory belongs to the whole process, and it makes the relative CSV name
        ' written by AxAcxLog1 land in this test's folder, where the test reads it back.
        Environment.CurrentDirectory = m_Folder
        ' Show raises Load, which fills the text boxes with the defaults the first test checks.
        m_Form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Dispose()
        Environment.SetEnvironmentVariable("AIO_STANDIN_VOLTS", Nothing)
        ' The recursive delete also removes the CSV file written into the folder.
        Directory.Delete(m_Folder, True)
    End Sub

    Function Field(ByVal Name As String) As Control
        ' Controls looks only at the form's direct children, so a control placed inside a
        ' container would give Nothing here.
        Return m_Form.Controls(Name)
    End Function

    Sub Press(ByVal Name As String)
        ' PerformClick raises Click, so the Handles method runs to its end before the next line.
        CType(Field(Name), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub WindowOpensWithTheDefaults()
        Assert.Equal("AIO000", Field("TextDevice").Text)
        Assert.Equal("0", Field("TextTarget").Text)
        Assert.Equal("1000", Field("TextSamples").Text)
        Assert.Equal("5", Field("TextLimit").Text)
    End Sub

    <Fact>
    Public Sub InitialiseOpensTheDeviceOrShowsTheDriverError()
        Press("ButtonInit")
        ' ButtonInit_Click clears TextInf first, so on success the box holds exactly this one
        ' line.
        Assert.Equal("デバイスAIO000の初期化処理が正常終了しました。" & vbCrLf, Field("TextInf").Text)

        Field("TextDevice").Text = "AIO999"
        ' The box is cleared again, then AioInit rejects the name and ErrorHandler appends its
        ' three lines; the device opened by the first press stays registered.
        Press("ButtonInit")
        Assert.Equal("関数AioInitでエラーが発生しました。" & vbCrLf &
                     "エラーコード：10001" & vbCrLf &
                     "エラー内容：デバイス名が正しくありません。" & vbCrLf, Field("TextInf").Text)
    End Sub

    <Fact>
    Public Sub StartShowsStatisticsHistogramAndCsv()
        ' 1.5 V is code 37683.2 on ±10 V at 16 bits; the target is set to the same level.
        Environment.SetEnvironmentVariable("AIO_STANDIN_VOLTS", "1.5")
        ' VoltToBinary gives CInt(37683.2) = 37683, the value checked below in LabelTargetBin.
        Field("TextTarget").Text = "1.5"
        Press("ButtonInit")
        Press("ButtonStart")

        Dim Average As Double = CDbl(Field("LabelAverage").Text)
        ' With noise of about 2 LSB over 1000 samples, the average stays well within this band
        ' around 37683.2.
        Assert.InRange(Average, 37682.5, 37684)
        Assert.InRange(CDbl(Field("LabelSD").Text), 1.5, 2.5)
        Assert.InRange(CInt(Field("LabelMax").Text), 37684, 37700)
        Assert.InRange(CInt(Field("LabelMin").Text), 37666, 37682)
        ' The total is the sum of the 1000 readings, so it lies close to 1000 times their average.
        Assert.InRange(CDbl(Field("LabelTotal").Text), Average * 1000 - 50, Average * 1000 + 50)
        Assert.Equal("37683", Field("LabelTargetBin").Text)

        Dim Counts() As Integer = Array.ConvertAll(File.ReadAllLines("eTest_Histogram.csv"), AddressOf Integer.Parse)
        ' One count per class: 5 * 2 + 1 = 11 classes, from -5 to +5 LSB around the target.
        Assert.Equal(11, Counts.Length)
        ' Readings more than 5 LSB from the target fall outside every class, so the sum can be
        ' below 1000.
        Assert.InRange(Counts.Sum(), 900, 1000)
        ' GetOcx gives the control inside the wrapper, and the cast reaches the values that
        ' DisplayData received.
        Dim Bar = CType(CType(Field("AxAcxBar1"), AxACXBARLib.AxAcxBar).GetOcx(), ActiveX.AcxBarStandIn)
        Assert.Equal(Array.ConvertAll(Counts, Function(c) CDbl(c)), Bar.Values)
        ' EndsWith is used because the box still starts with the message shown when acquisition
        ' began.
        Assert.EndsWith("データ取得と解析が完了しました。" & vbCrLf, Field("TextInf").Text)

        ' 70000 samples at 1.5 V total about 2.6E9, more than an Integer holds.
        Field("TextSamples").Text = "70000"
        ' The device opened by the first press is reused; only the sample count changes.
        Press("ButtonStart")
        ' The band allows one LSB per sample around 37683 * 70000.
        Assert.InRange(CDbl(Field("LabelTotal").Text), 37683 * 70000.0 - 70000, 37683 * 70000.0 + 70000)
    End Sub

    <Fact>
    Public Sub StartBeforeInitialiseShowsTheDriverError()
        Press("ButtonStart")
        Assert.Contains("関数AioSetAiStopTimesでエラーが発生しました。" & vbCrLf & "エラーコード：10002", Field("TextInf").Text)
    End Sub

    <Fact>
    Public Sub RangeOverHistogramGivesTheCountsAboveAndBelow()
        Dim Spc = CType(Field("AxAcxSPC1"), AxACXSPCLib.AxAcxSPC)
        Dim Above As Integer = -1, Below As Integer = -1
        AddHandler Spc.RangeOverHistogram, Sub(s, e)
                                               Above = e.lMaximumNumber
                                               Below = e.lMinimumNumber
                                           End Sub
        ' The six values: -9 lies below -5, 7 and 8 lie above 5, and -5, 0 and 5 fall into the two
        ' classes.
        Spc.DataPointNumber = 6
        Spc.SetDataValue(New Integer() {-9, -5, 0, 5, 7, 8})
        Spc.SeparateNumber = 2
        Spc.MaximumRange = 5
        Spc.MinimumRange = -5
        Dim Data As Object = Nothing
        Spc.GetHistogramDataEx(Data)

        ' Classes [-5, 0) and [0, 5]: the last one holds its upper boundary too.
        Assert.Equal(New Integer() {1, 2}, Data)
        Assert.Equal(2, Above)
        Assert.Equal(1, Below)
    End Sub

    <Fact>
    Public Sub ValuesExtremesAndHistogramArraysFollowTheData()
        Dim Spc = CType(Field("AxAcxSPC1"), AxACXSPCLib.AxAcxSPC)
        Spc.DataPointNumber = 5
        Spc.SetDataValue(New Double() {4, -1, 7, 2, 7})
        ' The indexer replaces -1 at index 1, giving 4, 8, 7, 2, 7: maximum 8, sum 28.
        Spc(1) = 8
        Assert.Equal(8.0F, Spc.GetMaximumData())
        Assert.Equal(28.0F, Spc.GetSumData())

        ' From index 2 on: the first of the two 7s, and the 2 at index 3.
        Dim Value As Single, Index As Integer
        Assert.Equal(0, Spc.GetMaximumDataEx(2, Value, Index))
        Assert.Equal({7.0F, 2.0F}, {Value, CSng(Index)})
        ' From index 1 on the values are 8, 7, 2, 7, so the minimum 2 is at index 3.
        Assert.Equal(0, Spc.GetMinimumDataEx(1, Value, Index))
        Assert.Equal({2.0F, 3.0F}, {Value, CSng(Index)})
        ' Start index 5 equals the number of points, so no value is left and a nonzero code comes
        ' back.
        Assert.NotEqual(0, Spc.GetMaximumDataEx(5, Value, Index))

        ' Classes [0, 5) and [5, 10] hold 4, 2 and 8, 7, 7.
        Spc.SeparateNumber = 2
        Spc.MaximumRange = 10
        Spc.MinimumRange = 0
        Dim Doubles(1) As Double, Counts(1) As Integer
        ' The array has exactly SeparateNumber elements; the one-element array below is too short
        ' and gives a nonzero code.
        Assert.Equal(0S, Spc.GetHistogramData(Doubles))
        Assert.Equal(New Double() {2, 3}, Doubles)
        ' Counts(0) is passed by reference, and the counts are written from that element on
        ' through the whole array.
        Assert.Equal(0S, Spc.GetHistogramDataInLONG(Counts(0)))
        Assert.Equal(New Integer() {2, 3}, Counts)
        Assert.NotEqual(0S, Spc.GetHistogramData(New Double(0) {}))
    End Sub

    <Fact>
    Public Sub RangeOverGivesTheBarOverTheMaximum()
        Dim Bar = CType(Field("AxAcxBar1"), AxACXBARLib.AxAcxBar)
        Dim Status As Short = -1, Number As Short = -1
        AddHandler Bar.RangeOver, Sub(s, e)
                                      Status = e.rangeStatus
                                      Number = e.barNumber
                                  End Sub
        Bar.DataMaximumRange = 10
        Bar.BarNumber = 3
        ' Bar 1 holds 11, above DataMaximumRange 10, so RangeOver reports that bar with status 1;
        ' bars are counted from 0.
        Bar.DisplayData(New Integer() {1, 11, 2})

        Assert.Equal(1S, Status)
        Assert.Equal(1S, Number)
    End Sub

    <Fact>
    Public Sub WrapperMemberThrowsBeforeItsControlExists()
        Using Spc As New AxACXSPCLib.AxAcxSPC
            ' The new wrapper was never shown, so its control does not exist yet and reading the
            ' property throws; Using disposes the wrapper afterwards.
            Assert.Throws(Of AxACXSPCLib.AxHost.InvalidActiveXStateException)(Function() Spc.DataPointNumber)
        End Using
    End Sub

End Class
