' Runs a serial polling state machine against a module. Each call to Main_BigCycle moves the
' shared WorkNum counter one stage forward and runs only that stage: reset, live monitoring,
' configuration read, configuration write, calibration read, calibration write, remote control. A
' stage with no pending ComCmd request exits early, so an idle loop mostly repeats the monitor
' read. A failed transfer sets WorkNum to 0, so the next call runs the reset stage. The
' configuration helpers step through the timer, system and module blocks while moving the progress
' bar, and ReadMoudleInfo turns the model, version and date registers into display strings.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Object
Imports System.Collections.Generic
Imports System
Imports NorleNix.Common
Module WorkMain_530P
    ''' <summary>
    ''' How many extra monitor cycles pass between ReadMonitorConfig calls in stage 2. With 20,
    ''' ComCmd.times runs 0 to 20 and the read happens only at 0, so once every 21 monitor reads.
    ''' </summary>
    Public interval As UShort = 20

#Region "529无窗口"
    Public Event ReadMoreOverEvent_Small()
    Public Event Ev_Set_fr_From As NorleNix.Common.De_Set_fr_From
    Public Event Ev_ChangeTreeview As NorleNix.Common.De_ChangeTreeview

    ''' <summary>
    ''' Calls ProgressBarShow with the value unchanged. This module passes -1 when an operation ends
    ''' or fails, and 5 to 100 while one is running.
    ''' </summary>
    Public Sub SetProgressBarValue(ByVal value As Integer)
        ProgressBarShow(value)
    End Sub

    '用于非Config按钮按下时，入口，不能经过读取配置
    Public Sub Main_BigCycle()
        Try
            ' Called repeatedly. WorkNum goes up by one per call, so stages 2 to 7 run in order.
            ' Then Case Else sets 1, and the next call runs stage 2 again. Stage 1 runs only after
            ' some stage has set WorkNum to 0.
            WorkNum += 1
            ' A pending calibration write overrides the counter and jumps straight to stage 6.
            If (ComCmd.WriteJZData > 0) Then WorkNum = 6

            ' The wanted baud rate, parity and stop bits are applied to the port on every pass
            ' before any transfer, so a changed setting takes effect on the next call.
            If COM.BaudRate <> _BaudRate Then
                COM.BaudRate = _BaudRate
                debugPrint("切换了_BaudRate @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@", False)
            End If
            If COM.Parity <> _Parity Then
                COM.Parity = _Parity
                debugPrint("切换了_Parity @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@", False)
            End If
            If COM.StopBits <> _StopBits Then
                COM.StopBits = _StopBits
                debugPrint("切换了_StopBits @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@", False)
            End If
            Dim ConfigChangeFlag As Boolean = False
            Select Case WorkNum
                Case 1
                    ' Clears every pending request so a failed command is not left queued. A port
                    ' refresh is requested only when no COM error is flagged.
                    ComCmd.RConfig = False : ComCmd.WConfig = False : ComCmd.WriteJZData = 0
                    ComCmd.RemoteControl = 0 : ComCmd.RData = 0
                    ProgressBarShow(-1)
                    ExitButtonShow(False)
                    If Com_Err = False Then Com_Refresh = True
                Case 2
                    '写地址功能在这
                    '********************************************
                    If (WriteModaddr > 0) Then
                        ' The module address is written with function 6 to slave address 0. This
                        ' is allowed only for OperatePower 1, 3, 4 or 5. If the write fails,
                        ' WriteModaddr stays set and the write is retried on the next stage-2
                        ' pass.
                        If (OperatePower = 1) Or (OperatePower = 3) Or (OperatePower = 4) Or (OperatePower = 5) Then
                            TestConnect = True
                            If ReadWriteData(&H0, &H6, Addr_Config_3400 + Config_3400.模块地址, WriteModaddr) Then
                                ' On success the monitor read below still runs, but the next call
                                ' goes to the reset stage.
                                WorkNum = 0 : WriteModaddr = 0
                                TestConnect = False
                            End If
                            Thread.Sleep(50)
                        Else
                            MsgboxShow(Info(ParaSet_530P.info_Text.密码错误或无权操作)) : WriteModaddr = 0
                        End If

                    End If
                    '********************************************
                    If Not ReadWriteData(ModAddr, &H3, Addr_Monitor, Monitor.总数) Then
                        WorkNum = 0 : Exit Sub
                    End If
                    ' InData holds the last response. It is copied to RealTimeData only after a
                    ' successful read of Monitor.总数 registers, so a failed read leaves the old
                    ' values in place.
                    InData.CopyTo(RealTimeData, 0)
                    If ComCmd.RMonitorConfig Then
                        If ComCmd.times <= 0 Then
                            ReadMonitorConfig() '短时间间隔的不再读取设置参数
                        End If
                        ' The counter goes 0, 1, …, interval and then back to 0. ReadMonitorConfig
                        ' runs only on the passes where it is 0.
                        ComCmd.times = IIf(ComCmd.times = interval, 0, ComCmd.times + 1)
                    End If

                Case 3
                    '读配置功能在这，读配置时不需要更改读取寄存器。读取过程中不读取实时数据
                    '读取配置
                    If Not ComCmd.RConfig Then Exit Sub
                    ' The flag is cleared before the read, so a failed read is not retried unless
                    ' it is requested again.
                    ComCmd.RConfig = False
                    If ReadModConfig() Then
                        Config_string_Conversion_B()
                        ' Ev_ChangeTreeview is raised only when the model read with the
                        ' configuration differs from the model being monitored.
                        If ContrConfigName <> ContrMonitorName Then
                            ConfigChangeFlag = True
                        End If
                        SetTittleName(ContrConfigName)
                        ProgressBarShow(100)
                        ' The bar stays at 100 for about 450 ms before the form refresh, and is
                        ' hidden after it.
                        Thread.Sleep(450)
                        ReadValueFlag = True
                        FromRefresh()
                        ProgressBarShow(-1)
                        If ConfigChangeFlag Then
                            RaiseEvent Ev_ChangeTreeview()
                        End If
                        ' InitValue(1) = 1 selects the English label and any other value the
                        ' Chinese one. InitValue(0) is shown as the file name.
                        ToolStripLabel4.Text = IIf(InitValue(1) = 1, "Config File:", "配置文件：")
                        ToolStripLabel4.Visible = True
                        ToolStripTextBox4.Text = InitValue(0)
                        ToolStripTextBox4.Visible = True
                        MsgboxShow(Info(ParaSet_530P.info_Text.读取配置完成))
                    Else
                        WorkNum = 0
                    End If
                Case 4
                    '写配置功能，先点比较，再写，然后写FLASH
                    If Not ComCmd.WConfig Then Exit Sub
                    ' OperatePower 0 or 3 opens the password dialog first, and OperatePower is
                    ' checked again after it closes. Config writes allow 1, 2, 4 or 5, while
                    ' address and calibration writes allow 1, 3, 4 or 5.
                    If OperatePower = 0 Or OperatePower = 3 Then InPWAlert.ShowDialog()
                    If (OperatePower = 1) Or (OperatePower = 2) Or (OperatePower = 4) Or (OperatePower = 5) Then
                        If Not WriteConfig() Then
                            MsgboxShow(Info(ParaSet_530P.info_Text.写入数据失败)) : WorkNum = 0 : Exit Sub
                        End If

                        ''新增写入图片信息
                        If ComCmd.WritePicture Then
                            ' The picture request is used up here whatever the outcome. The write
                            ' is attempted only over USB.
                            ComCmd.WritePicture = False
                            If Not USB_Com Then
                                MsgBox(Info(ParaSet_530P.info_Text.只能通过USB连接后写入), MsgBoxStyle.Information, Info(ParaSet_530P.info_Text.提示))
                            Else
                                If Not WritePicture() Then
                                    MsgboxShow(Info(ParaSet_530P.info_Text.写入数据失败)) : WorkNum = 0 : Exit Sub
                                End If
                            End If
                        End If

                        ProgressBarShow(-1)
                        ComCmd.WConfig = False
                        MsgboxShow(Info(ParaSet_530P.info_Text.模块配置写入完成))
                    Else
                        MsgboxShow(Info(ParaSet_530P.info_Text.密码错误或无权操作))
                    End If
                    ' Runs after both the allowed and the refused branch, so a refused write does
                    ' not stay queued.
                    ProgressBarShow(-1)
                    ComCmd.WConfig = False
                Case 5
                    '读取记录功能
                    If Not ComCmd.ReadJZData Then Exit Sub
                    ' Reads Adjust.总数 calibration registers with function 3. JZCSFlag marks that
                    ' JZSJData now holds them.
                    If Not ReadWriteData(ModAddr, &H3, Addr_Adjust, Adjust.总数, 0) Then WorkNum = 0 : Exit Sub
                    For i As Integer = 0 To Adjust.总数 - 1
                        JZSJData(i) = InData(i)
                    Next
                    JZCSFlag = True
                Case 6
                    If ComCmd.WriteJZData = 0 Then Exit Sub
                    '写校准功能
                    If OperatePower = 0 Or OperatePower = 2 Then InPWAlert.ShowDialog()
                    If (OperatePower = 1) Or (OperatePower = 3) Or (OperatePower = 4) Or (OperatePower = 5) Then

                        ' Writes each JZDataBuf entry to the base address in the low 16 bits of
                        ' WriteJZData plus its index. For example, base &H1200 and I = 3 write
                        ' register &H1203.
                        For I As Integer = 0 To UBound(JZDataBuf)
                            ' Entries equal to &HFFFF are skipped unless JZFFFFEnable is set. The
                            ' flag is cleared after the loop, so it covers only one batch.
                            If JZDataBuf(I) = &HFFFF And Cmd.JZFFFFEnable = False Then Continue For
                            If Not ReadWriteData(ModAddr, 6, (ComCmd.WriteJZData And &HFFFF) + I, JZDataBuf(I)) Then WorkNum = 0 : ComCmd.WriteJZData = 0 : Exit Sub
                        Next
                        Cmd.JZFFFFEnable = False
                    Else
                        MsgboxShow(Info(ParaSet_530P.info_Text.密码错误或无权操作))
                    End If
                    ComCmd.WriteJZData = 0
                Case 7
                    If ComCmd.RemoteControl = 0 Then Exit Sub
                    ' Flag 0 writes coil Addr_Fun_05 + RemoteControl - 1 with 0, and any other
                    ' flag except -1 writes &HFF00. Flag -1 writes RemoteContorlValue with
                    ' function 6 to register RemoteControl - 1. For example, RemoteControl = 3
                    ' targets offset 2.
                    If RemoteContorlFlag = 0 Then
                        If Not ReadWriteData(ModAddr, &H5, Addr_Fun_05 + ComCmd.RemoteControl - 1, 0, 0) Then WorkNum = 0 : Exit Sub
                    ElseIf RemoteContorlFlag = -1 Then
                        If Not ReadWriteData(ModAddr, 6, ComCmd.RemoteControl - 1, RemoteContorlValue, 0) Then WorkNum = 0 : Exit Sub
                    Else
                        If Not ReadWriteData(ModAddr, &H5, Addr_Fun_05 + ComCmd.RemoteControl - 1, &HFF00, 0) Then WorkNum = 0 : Exit Sub
                    End If
                    ' After a successful write the flag is set to 1, so the next command writes
                    ' &HFF00 unless the flag is changed first.
                    RemoteContorlFlag = 1
                    ComCmd.RemoteControl = 0
                Case Else
                    WorkNum = 1
            End Select
        Catch ex As Exception
            debugPrint(ex.ToString)
        End Try
    End Sub


#End Region

#Region "530 配置相关函数"

    '读取配置 加到程序入口
    Public Function ReadModConfig(Optional WriteConfigNow As Boolean = False) As Boolean
        ' Reads the timer, system and module blocks in that order and stops at the first failure,
        ' hiding the bar and exit button. WriteConfigNow shows the exit button and uses lower
        ' progress steps (5, 10, 38 instead of 20, 30, 97).
        ReadModConfig = False
        ProgressBarShow(5)
        If WriteConfigNow Then ExitButtonShow(True)
        If BigConfig_Timers.ReadConfig Then
            If WriteConfigNow Then
                ProgressBarShow(5)
            Else
                ProgressBarShow(20)
            End If
        Else
            ProgressBarShow(-1) : ExitButtonShow(False) : Return False
        End If
        If BigConfig_System.ReadConfig Then
            If WriteConfigNow Then
                ProgressBarShow(10)
            Else
                ProgressBarShow(30)
            End If
        Else
            ProgressBarShow(-1) : ExitButtonShow(False) : Return False
        End If
        If BigConfig_Module.ReadConfig Then
            If WriteConfigNow Then
                ProgressBarShow(38)
            Else
                ProgressBarShow(97)
            End If
        Else
            ProgressBarShow(-1) : ExitButtonShow(False) : Return False
        End If
        Return True
    End Function
    Public Function ReadMonitorConfig() As Boolean
        ' Refreshes only the module and system blocks. It returns False at the first block that
        ' fails.
        If Not BigConfig_Module.ReadModValue Then
            Return False
        End If
        If Not BigConfig_System.ReadModValue Then
            Return False
        End If
        Return True
    End Function

    Public Function WriteConfig() As Boolean
        ' First reads the current values of all three blocks, moving the bar to 5, 15 and then 35.
        ' Any read failure aborts before anything is written.
        If BigConfig_Timers.ReadModValue Then
            ProgressBarShow(5)
        Else
            Return False
        End If
        If BigConfig_System.ReadModValue Then
            ProgressBarShow(15)
        Else
            Return False
        End If
        If BigConfig_Module.ReadModValue Then
            ProgressBarShow(35)
        Else
            Return False
        End If

        ' Writes the module, timer and system blocks in that order. A failure stops the remaining
        ' writes, so the device can be left partly updated.
        If Not BigConfig_Module.WriteConfig(50, 10) Then Return False
        If Not BigConfig_Timers.WriteConfig(60, 15) Then Return False
        If Not BigConfig_System.WriteConfig(85, 10) Then Return False
        Return True
    End Function
#End Region

#Region "ModuleInfo"
    Public Function ReadMoudleInfo() As Boolean
        ' On a read failure the function exits and returns its default False. Otherwise the result
        ' is set to True before the registers are decoded.
        If Not ReadWriteData(ModAddr, &H3, Addr_ModuleInfo, ModuleInfo.总数) Then debugPrint("553线程读取型号出错") : Exit Function
        ReadMoudleInfo = True
        InData.CopyTo(ModuleData, 0)
        ContrMonitorName = getContrType(ModuleData(ModuleInfo.产品型号))
        ' Versions are stored times ten. For example, 12 gives "V1.2".
        ContrMonitorSofVersion = "V" + Format(ModuleData(ModuleInfo.软件版本) / 10, "0.0")
        ContrMonitorHardVersion = "V" + Format(ModuleData(ModuleInfo.硬件版本) / 10, "0.0")
        ' Each date part is padded to two digits. For example, 24, 3 and 5 give "24-03-05".
        ContrMonitorSofVersionDate = Format(ModuleData(ModuleInfo.软件发布年), "00") & "-" & Format(ModuleData(ModuleInfo.软件发布月), "00") & "-" & Format(ModuleData(ModuleInfo.软件发布日), "00")
        ContrMonitorHardVersionDate = Format(ModuleData(ModuleInfo.硬件发布年), "00") & "-" & Format(ModuleData(ModuleInfo.硬件发布月), "00") & "-" & Format(ModuleData(ModuleInfo.硬件发布日), "00")
    End Function
#End Region

End Module
