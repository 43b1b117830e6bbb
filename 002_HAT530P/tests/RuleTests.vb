Imports NorleNix.Common
Imports Xunit

'各功能所依赖的规则和出错路径
<Collection("Device")>
Public Class RuleTests
    Inherits DeviceTests

    Public Sub New(Device As DeviceFixture)
        MyBase.New(Device)
    End Sub

    <Fact>
    Public Sub ModuleValuesAreRefreshedOnlyWhenTimesIsZero()
        ' With times at 20, the pass brings it back to 0 without reading module values, so
        ' ModValue keeps the zeros of a fresh group.
        ComCmd.RMonitorConfig = True : ComCmd.times = 20
        Main_BigCycle()
        Assert.Equal(0, ComCmd.times)
        Assert.All(BigConfig_Module.ModValue, Sub(Value) Assert.Equal(0US, Value))
    End Sub

    <Fact>
    Public Sub JZFFFFEnableWritesEmptyEntriesForOneWriteOnly()
        ' With JZFFFFEnable set, all 14 entries are written, &HFFFF ones included. The flag is
        ' then cleared, so the next write of the same all-empty buffer sends nothing.
        Cmd.JZFFFFEnable = True
        ComCmd.WriteJZData = Mod_Enum_530P.Addr_Adjust
        Assert.Equal(14, Device.WritesDuring(Sub() RunCycle(Function() ComCmd.WriteJZData = 0)).Length)
        Assert.False(Cmd.JZFFFFEnable)
        ComCmd.WriteJZData = Mod_Enum_530P.Addr_Adjust
        Assert.Empty(Device.WritesDuring(Sub() RunCycle(Function() ComCmd.WriteJZData = 0)))
    End Sub

    <Fact>
    Public Sub RemoteFlagTurnsOffOrWritesARegisterThenFallsBackToOn()
        ' Flag 0 turns coil 2 off and resets the flag to 1. Flag -1 writes RemoteContorlValue to
        ' register RemoteControl minus one, which is 3000, and afterwards the command turns the
        ' coil on again.
        RemoteContorlFlag = 0 : ComCmd.RemoteControl = 3
        Assert.Equal({"coil 2 = off"}, Device.WritesDuring(Sub() RunCycle(Function() ComCmd.RemoteControl = 0)))
        Assert.Equal(1, RemoteContorlFlag)
        RemoteContorlFlag = -1 : RemoteContorlValue = 4321 : ComCmd.RemoteControl = 3001
        Assert.Equal({"register 3000 = 4321"}, Device.WritesDuring(Sub() RunCycle(Function() ComCmd.RemoteControl = 0)))
        ComCmd.RemoteControl = 3
        Assert.Equal({"coil 2 = on"}, Device.WritesDuring(Sub() RunCycle(Function() ComCmd.RemoteControl = 0)))
    End Sub

    <Fact>
    Public Sub ModuleAddressNeedsTheRight()
        ' Power 2 does not allow an address write, so nothing goes out.
        OperatePower = 2 : WriteModaddr = 5
        Assert.Empty(Device.WritesDuring(Sub() Main_BigCycle()))
        Assert.Equal(0, WriteModaddr) '拒绝后不再每个周期重复提示
    End Sub

    <Fact>
    Public Sub FailedExchangesSetComErrAndSendTheCycleBackToStateOne()
        '异常应答(功能码 4)、不应答的地址、关闭的串口
        For Each Exchange As Func(Of Boolean) In {Function() ReadWriteData(1, 4, 0, 1, 0), Function() ReadWriteData(9, 3, 0, 1, 0),
                                                  Function()
                                                      COM.Close()
                                                      Try
                                                          Return ReadWriteData(1, 3, 0, 1, 0)
                                                      Finally
                                                          COM.Open()
                                                      End Try
                                                  End Function}
            ' Each case gets one attempt: the device answers function 4 with an exception, address
            ' 9 never answers and the read times out, and the closed port throws. Each case must
            ' return False and set Com_Err.
            Com_Err = False
            Assert.False(Exchange())
            Assert.True(Com_Err)
        Next
        ' A configuration read at the silent address 9 fails and sets WorkNum to 0, and the next
        ' cycle drops the request instead of retrying it.
        ModAddr = 9 : ComCmd.RConfig = True
        Main_BigCycle()
        Assert.Equal(0, WorkNum)
        Main_BigCycle()
        Assert.False(ComCmd.RConfig)
    End Sub
End Class
