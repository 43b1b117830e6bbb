Imports NorleNix.Common
Imports Xunit

'每个功能一个测试: 像窗口那样设置请求,再调用 Main_BigCycle 直到完成
<Collection("Device")>
Public Class CycleTests
    Inherits DeviceTests

    Public Sub New(Device As DeviceFixture)
        MyBase.New(Device)
    End Sub

    <Fact>
    Public Sub SetInitvalueFillsTheThreeGroups()
        Assert.Equal({5US, 5US, 1US, 90US}, BigConfig_Timers.ConfigValue.Take(4))
        Assert.Equal({1000, 12}, {BigConfig_Timers.Addr, BigConfig_Timers.Count})
        Assert.Equal(230US, BigConfig_System.ConfigValue(Mod_Enum_530P.Config_System.额定电压))
        Assert.Equal({1100, 23}, {BigConfig_System.Addr, BigConfig_System.Count})
        Assert.Equal({0US, 1US, 0US, 0US, 0US}, BigConfig_Module.ConfigValue)
        Assert.Equal(1600, BigConfig_Module.Addr)
    End Sub

    <Fact>
    Public Sub ReadMoudleInfoFillsTypeVersionsAndDates()
        Assert.True(ReadMoudleInfo())
        Assert.Equal({"HAT530P", "V2.3", "V1.1", "24-06-01", "23-12-31"},
                     {ContrMonitorName, ContrMonitorSofVersion, ContrMonitorHardVersion, ContrMonitorSofVersionDate, ContrMonitorHardVersionDate})
    End Sub

    <Fact>
    Public Sub MonitoringReadsRealTimeDataAndRefreshesModuleValues()
        ComCmd.RMonitorConfig = True
        Main_BigCycle()
        ' One cycle from state 1 with monitoring requested reads the real-time data and leaves
        ' WorkNum at 2, the state that makes the window reload its grid.
        Assert.Equal(2, WorkNum)
        ' The fixture sets monitor word i to 1000 + i, except word 35, which holds 530. So 一路UAB
        ' is read at offset 5 and the model code at offset 35.
        Assert.Equal(1005US, RealTimeData(Mod_Enum_530P.Monitor.一路UAB))
        Assert.Equal(530US, RealTimeData(Mod_Enum_530P.Monitor.控制器型号))
        ' times starts at 0, so this pass also refreshes the module and system groups' module
        ' values and counts times up to 1.
        Assert.Equal(ReadBack(1600, 5), BigConfig_Module.ModValue)
        Assert.Equal(ReadBack(1100, 23), BigConfig_System.ModValue)
        Assert.Equal(1, ComCmd.times)
    End Sub

    <Fact>
    Public Sub ReadConfigurationShowsModuleValues()
        ComCmd.RConfig = True
        ' RunCycle repeats Main_BigCycle until the request field is cleared, which marks the
        ' request as served.
        RunCycle(Function() Not ComCmd.RConfig)
        Assert.Equal(ReadBack(1100, 23), BigConfig_System.ConfigValue)
        Assert.Equal(BigConfig_Timers.ModValue, BigConfig_Timers.ConfigValue)
        Assert.Equal("HAT530P", ContrConfigName)
        Assert.Equal({"配置文件：", "HAT530P"}, {ToolStripLabel4.Text, ToolStripTextBox4.Text})
    End Sub

    <Fact>
    Public Sub WriteConfigurationWritesOnlyTheChangedWord()
        Assert.True(ReadModConfig())
        ' After ReadModConfig, ModValue matches the controller, so raising Timers word 3 from 103
        ' to 104 must produce a single write at 1000 + 3.
        Dim NewValue As UShort = BigConfig_Timers.ConfigValue(3) + 1US
        BigConfig_Timers.ConfigValue(3) = NewValue
        ComCmd.WConfig = True
        Dim Writes() As String = Device.WritesDuring(Sub() RunCycle(Function() Not ComCmd.WConfig))
        Assert.Equal({"register 1003 = " & NewValue}, Writes)
        Assert.Equal(NewValue, ReadBack(1003, 1)(0))
    End Sub

    <Fact>
    Public Sub WriteConfigurationWithPictureOverUsbWritesThePicture()
        PictureFile = IO.Path.GetTempFileName()
        IO.File.WriteAllBytes(PictureFile, {&H12, &H34, &H56})
        Assert.True(ReadModConfig())
        ' Over USB the bytes 12 34 56 go to registers 20000 and 20001 as 4660 and 22016. No
        ' configuration word is written, because none differs.
        ComCmd.WConfig = True : ComCmd.WritePicture = True : USB_Com = True
        Dim Writes() As String = Device.WritesDuring(Sub() RunCycle(Function() Not ComCmd.WConfig))
        Assert.Equal({"register 20000 = 4660", "register 20001 = 22016"}, Writes)
        Assert.False(ComCmd.WritePicture)
        IO.File.Delete(PictureFile)
    End Sub

    <Fact>
    Public Sub ReadCalibrationFillsJZSJDataEveryPass()
        ComCmd.ReadJZData = True
        ' ReadJZData stays set after a read, so calibration is read again on every pass while it
        ' is requested.
        RunCycle(Function() JZCSFlag)
        Assert.Equal(ReadBack(2000, 14), JZSJData)
        Assert.True(ComCmd.ReadJZData)
    End Sub

    <Fact>
    Public Sub WriteCalibrationSkipsEmptyEntries()
        ' Only entry 2 is not &HFFFF, so the single write goes to 2000 + 2.
        JZDataBuf(2) = 777
        ComCmd.WriteJZData = Mod_Enum_530P.Addr_Adjust
        Dim Writes() As String = Device.WritesDuring(Sub() RunCycle(Function() ComCmd.WriteJZData = 0))
        Assert.Equal({"register 2002 = 777"}, Writes)
    End Sub

    <Fact>
    Public Sub RemoteControlTurnsTheCoilOn()
        ' RemoteControl holds the enum value plus one, and the coil written is RemoteControl minus
        ' one, so 报警复位 drives coil 7.
        ComCmd.RemoteControl = Mod_Enum_530P.Fun_05.报警复位 + 1
        Dim Writes() As String = Device.WritesDuring(Sub() RunCycle(Function() ComCmd.RemoteControl = 0))
        Assert.Equal({"coil 7 = on"}, Writes)
    End Sub

    <Fact>
    Public Sub ModuleAddressIsBroadcastAndUsedAfterwards()
        Try
            WriteModaddr = 5 : ModAddr = 5
            RunCycle(Function() WriteModaddr = 0)
            Assert.Equal(5US, ReadBack(3400, 1)(0))
        Finally
            ' The address is broadcast back to 1 so that the other tests, which share the device
            ' and reset ModAddr to 1, still get answers.
            ReadWriteData(0, 6, 3400, 1)
        End Try
    End Sub

    <Fact>
    Public Sub PortSettingsAreAppliedBeforeTheExchange()
        Try
            _BaudRate = 19200
            ' A cycle copies _BaudRate to COM, and its exchange still succeeds. The Finally
            ' restores both, because every test shares COM and _BaudRate.
            Main_BigCycle()
            Assert.Equal(19200, COM.BaudRate)
            Assert.Equal(2, WorkNum)
        Finally
            _BaudRate = 9600 : COM.BaudRate = 9600
        End Try
    End Sub

    <Fact>
    Public Sub InfoFollowsTheLanguage()
        Assert.Equal("读取配置完成", Info(ParaSet_530P.info_Text.读取配置完成))
        ' The base constructor resets InitValue, so switching to English here does not carry into
        ' other tests.
        InitValue(1) = "1"
        Assert.Equal("Configuration read", Info(ParaSet_530P.info_Text.读取配置完成))
    End Sub
End Class
