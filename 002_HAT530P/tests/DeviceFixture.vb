Imports NorleNix.Common
Imports Xunit

'启动替身控制器(socat 伪终端上的 HAT530P_Device),在其上打开 COM,测试完成后结束
Public Class DeviceFixture
    Implements IDisposable
    ''' <summary>
    ''' The process id keeps the pty link, and its register file at the same path plus .txt, apart
    ''' from other test runs.
    ''' </summary>
    Private ReadOnly Link As String = IO.Path.Combine(IO.Path.GetTempPath(), "hat530p-test-" & Process.GetCurrentProcess.Id)
    Private ReadOnly Socat As Process
    Private ReadOnly Lines As New List(Of String)

    '监控 0-40 为 1000+i(35 为 530),模块信息,三组配置为 100+i,校准 500+i
    Private Shared Function StartValues() As IEnumerable(Of String)
        Dim Values As New List(Of String)
        For i As Integer = 0 To 40
            Values.Add(i & "=" & If(i = 35, 530, 1000 + i))
        Next
        For Each Base As Integer In {1000, 1100, 1600}
            Values.AddRange(Enumerable.Range(0, 23).Select(Function(i) Base + i & "=" & 100 + i))
        Next
        Values.AddRange(Enumerable.Range(0, 14).Select(Function(i) 2000 + i & "=" & 500 + i))
        Values.AddRange({"3400=1", "9905=23", "9907=24", "9908=6", "9909=1", "9910=11", "9912=23", "9913=12", "9914=31", "9916=530"})
        Return Values
    End Function

    Public Sub New()
        IO.File.WriteAllLines(Link & ".txt", StartValues)
        Dim Device As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/HAT530P_Device/bin/Debug/net48/HAT530P_Device.exe"))
        ' socat creates a pty at Link and runs HAT530P_Device under mono with its standard input
        ' and output on that pty. The device's standard error passes through to socat's, which is
        ' redirected here.
        Socat = Process.Start(New ProcessStartInfo("socat", "PTY,link=" & Link & ",raw,echo=0 ""EXEC:mono " & Device & " " & Link & ".txt""") With {.UseShellExecute = False, .RedirectStandardError = True})
        AddHandler Socat.ErrorDataReceived, Sub(sender, e)
                                                SyncLock Lines
                                                    If e.Data IsNot Nothing Then Lines.Add(e.Data)
                                                End SyncLock
                                            End Sub
        Socat.BeginErrorReadLine()
        ' The loop waits up to 5 s (50 × 100 ms) for socat to create the link before the port is
        ' opened.
        For i As Integer = 1 To 50
            If IO.File.Exists(Link) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        COM.PortName = Link
        COM.Open()
        ' The result is ignored. With 10 retries of 500 ms each, this read only gives mono time to
        ' start the device.
        ReadWriteData(1, 3, 0, 1, 10) '等替身启动
    End Sub

    '运行 Action,返回替身在这期间报告的写入
    Public Function WritesDuring(Action As Action) As String()
        SyncLock Lines
            Lines.Clear()
        End SyncLock
        Action()
        ' The device reports a write on standard error, which arrives on another thread and may
        ' come after Action returns. The pause lets those lines come in.
        Threading.Thread.Sleep(300)
        SyncLock Lines
            Return Lines.Where(Function(Line) Line.StartsWith("register") Or Line.StartsWith("coil")).ToArray
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        COM.Close()
        Socat.Kill()
        Socat.WaitForExit()
        IO.File.Delete(Link & ".txt")
    End Sub
End Class

''' <summary>
''' All tests in the "Device" collection share one DeviceFixture, so one device and one port. xUnit
''' runs a collection's tests one after another, which the shared module state needs.
''' </summary>
<CollectionDefinition("Device")>
Public Class DeviceCollection
    Implements ICollectionFixture(Of DeviceFixture)
End Class

'测试基类: 每个测试前恢复默认值和请求,周期从状态 1 之后开始
Public MustInherit Class DeviceTests
    Protected ReadOnly Device As DeviceFixture

    ''' <summary>
    ''' xUnit creates a new instance for each test, so this constructor resets the module-level
    ''' state every test changes. OperatePower 1 allows address writes, and RemoteContorlFlag 1
    ''' makes remote commands turn coils on.
    ''' </summary>
    Protected Sub New(Device As DeviceFixture)
        Me.Device = Device
        InitValue = {"HAT530P", "0"}
        SetInitvalue()
        ComCmd = New _ComCmd : Cmd = New _Cmd
        WorkNum = 1 : ModAddr = 1 : WriteModaddr = 0 : OperatePower = 1 : RemoteContorlFlag = 1
        JZCSFlag = False : USB_Com = False
        For i As Integer = 0 To UBound(JZDataBuf)
            JZDataBuf(i) = &HFFFF '窗口里空的校准格
        Next
    End Sub

    Protected Sub RunCycle(Served As Func(Of Boolean))
        ' RunCycle allows at most 20 cycles, and the assert below fails the test if the request
        ' was never served.
        For i As Integer = 1 To 20
            Main_BigCycle()
            If Served() Then Exit For
        Next
        Assert.True(Served(), "request not served")
    End Sub

    Protected Shared Function ReadBack(Addr As Integer, Count As Integer) As UShort()
        Assert.True(ReadWriteData(ModAddr, 3, Addr, Count))
        ' ReadWriteData gives InData a new array on each read, so later reads do not change the
        ' returned array.
        Return InData
    End Function
End Class
