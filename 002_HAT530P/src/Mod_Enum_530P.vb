''' <summary>
''' Defines the controller's register map: start addresses for each parameter, monitor, info and
''' picture block, and enums whose members number the registers or bits inside one block, starting
''' from 0. Each enum's 总数 member gives the block length, and other modules use it to size their
''' arrays, as Initvalue_530P does. The JianKong enums name the 16 bit positions of one status word.
''' The two Fun_05 enums list positions used with Modbus function 05, writing a single coil, each
''' set with its own base address.
''' </summary>
Module Mod_Enum_530P
    ''' <summary>
    ''' These hex constants are round decimals: &amp;H3E8 = 1000, &amp;H44C = 1100, &amp;H578 =
    ''' 1400, &amp;H5DC = 1500, &amp;H640 = 1600.
    ''' </summary>
    Public Const Addr_Timers As UInteger = &H3E8
    Public Const Addr_System As UInteger = &H44C
    Public Const Addr_Input As UInteger = &H578
    Public Const Addr_Output As UInteger = &H5DC
    Public Const Addr_Module As UInteger = &H640

    ''' <summary>
    ''' &amp;H7D0 is 2000, the same value as Addr_Config_2000 below.
    ''' </summary>
    Public Const Addr_Adjust As UInteger = &H7D0
    ''' <summary>
    ''' From here on the addresses are ordinary Public fields rather than Const, so they can be
    ''' reassigned at run time.
    ''' </summary>
    Public Addr_Monitor As UShort = &H0

    ''' <summary>
    ''' Each block address equals the number in its enum name: &amp;H7D0 = 2000, &amp;H898 = 2200,
    ''' &amp;H960 = 2400, &amp;HA28 = 2600.
    ''' </summary>
    Public Addr_Config_2000 As UShort = &H7D0
    Public Addr_Config_2200 As UShort = &H898
    Public Addr_Config_2400 As UShort = &H960
    Public Addr_Config_2600 As UShort = &HA28

    ''' <summary>
    ''' &amp;HBB8 = 3000, &amp;HC80 = 3200 and &amp;HD48 = 3400, again matching the Config_3000,
    ''' Config_3200 and Config_3400 names.
    ''' </summary>
    Public Addr_Config_3000 As UShort = &HBB8
    Public Addr_Config_3200 As UShort = &HC80
    Public Addr_Config_3400 As UShort = &HD48

    ''' <summary>
    ''' &amp;H26AC is 9900. The 20 ModuleInfo entries would occupy 9900 to 9919 if they are laid out
    ''' from here.
    ''' </summary>
    Public Addr_ModuleInfo As UShort = &H26AC
    '图片数据起始地址,每个寄存器两个字节,高字节在前
    Public Addr_Picture As UShort = &H4E20

#Region "05功能码地址定义"
    '05 操作地址
    Public Enum Fun_05
        遥控A电源合闸 = 0
        遥控分闸 = 1
        遥控B电源合闸 = 2
        遥控2路分闸 = 3
        自动_手动 = 4
        A主用状态设置 = 5
        B主用状态设置 = 6
        报警复位 = 7
        遥控发电机组1开机 = 8
        遥控发电机组1停机 = 9
        保留10 = 10
        保留11 = 11
        遥控输出口1输出 = 12
        保留13 = 13
        保留14 = 14
        保留15 = 15
    End Enum
    ''' <summary>
    ''' The Fun_05 positions use a base of 0.
    ''' </summary>
    Public Addr_Fun_05 As UShort = &H0
    '   HAT530P
    Public Enum HAT530P_Fun05
        遥控一路合闸 = 0
        分闸 = 1
        遥控二路合闸 = 2
        保留2 = 3
        自动手动模式 = 4
        手动 = 5
        总数 = 6
    End Enum
    ''' <summary>
    ''' HAT530P_Fun05 has its own base of &amp;H3A98, which is 15000, separate from Addr_Fun_05.
    ''' </summary>
    Public Addr_HAT530P_Fun_05 As UShort = &H3A98
#End Region


#Region "数据类型--------------------------------------------------"
    '0X01 起始地址
    Public Enum JianKong1
        一路开关状态 = 0
        一路正常 = 1
        二路开关状态 = 2
        二路正常 = 3

        自动_手动 = 4
        一路切换优先 = 5
        二路切换优先 = 6
        发电机开机输出状态 = 7
        强制分断输入口状态 = 8
        自投自复状态 = 9
        保留10 = 10
        保留11 = 11
        保留12 = 12
        保留13 = 13
        保留14 = 14
        保留15 = 15
        总数 = 16
    End Enum
    ' 0X02起始地址
    Public Enum JianKong2
        一路异常 = 0
        一路电压过高 = 1
        一路电压过低 = 2
        一路缺相 = 3
        一路逆相序 = 4
        一路过频 = 5
        一路欠频 = 6
        保留7 = 7
        二路异常 = 8
        二路电压过高 = 9
        二路电压过低 = 10
        二路缺相 = 11
        二路逆相序 = 12
        二路过频 = 13
        二路欠频 = 14
        保留15 = 15
        总数 = 16
    End Enum
    '0X03起始地址
    Public Enum JianKong3
        可编程输出口1状态 = 0
        可编程输出口2状态 = 1
        保留2 = 2
        保留3 = 3
        保留4 = 4
        保留5 = 5
        保留6 = 6
        保留7 = 7
        保留8 = 8
        保留9 = 9
        保留10 = 10
        保留11 = 11
        保留12 = 12
        保留13 = 13
        保留14 = 14
        保留15 = 15
        总数 = 16
    End Enum
    '0x04起始地址
    Public Enum JianKong0
        保留0 = 0
        保留1 = 1
        保留2 = 2
        保留3 = 3
        保留4 = 4
        保留5 = 5
        保留6 = 6
        保留7 = 7
        保留8 = 8
        保留9 = 9
        保留10 = 10
        保留11 = 11
        保留12 = 12
        保留13 = 13
        保留14 = 14
        保留15 = 15
        总数 = 16
    End Enum
    '0x05 起始地址
    Public Enum JianKong4
        保留0 = 0
        保留1 = 1
        保留2 = 2
        保留3 = 3
        保留4 = 4
        ''' <summary>
        ''' Only bits 5 to 7 of this word are named. Every other bit is a 保留 placeholder that keeps
        ''' the numbering continuous up to 总数 = 16.
        ''' </summary>
        S1合闸继电器输出 = 5
        S2合闸继电器输出 = 6
        分闸继电器输出 = 7
        保留8 = 8
        保留9 = 9
        保留10 = 10
        保留11 = 11
        保留12 = 12
        保留13 = 13
        保留14 = 14
        保留15 = 15
        总数 = 16
    End Enum
    '定时器设置
    Public Enum Config_Timers
        一路电压异常延时时间 = 0
        二路电压异常延时时间 = 1
        发电机组开机延时 = 2
        发电机组停机延时 = 3
        合闸延时 = 4
        分闸延时 = 5
        过转换延时 = 6
        开关转换间隔 = 7
        自投自复 = 8
        保留9 = 9
        保留10 = 10
        保留11 = 11
        总数 = 12
    End Enum

    ''' <summary>
    ''' Values 0 to 22 are contiguous, with 总数 = 23. Initvalue_530P relies on this to size
    ''' InitValue_Config_System and assigns every member.
    ''' </summary>
    Public Enum Config_System
        供电系统 = 0
        额定电压 = 1
        额定频率 = 2

        过压使能 = 3
        过压阈值 = 4
        过压返回值 = 5
        过压延时值 = 6
        保留7 = 7
        欠压阈值 = 8
        欠压返回值 = 9
        欠压延时值 = 10
        过频使能 = 11
        过频阈值 = 12
        过频返回值 = 13
        过频延时值 = 14
        欠频使能 = 15
        欠频阈值 = 16
        欠频返回值 = 17
        欠频延时值 = 18

        缺相监测使能 = 19
        逆相序监测使能 = 20
        保留21 = 21
        保留22 = 22
        总数 = 23

    End Enum

    '输入口设置
    Public Enum Config_Input
        总数 = 0
    End Enum


    '输出口设置
    Public Enum Config_Output
        输出口1设置 = 0
        输出口2设置 = 1
        保留2 = 2
        保留3 = 3
        保留4 = 4
        保留5 = 5
        总数 = 6
    End Enum
    '模块配置
    Public Enum Config_Module
        切换优先级设置 = 0
        模块地址 = 1
        自动_手动 = 2
        分断位设置 = 3
        停止位 = 4
        总数 = 5
    End Enum


    ''' <summary>
    ''' Its 14 members match the 14-element JZSJData(13) and JZDataBuf(13) buffers in Define_530P.
    ''' </summary>
    Public Enum Adjust ''ADC校准参数
        UA1系数 = 0
        UB1系数 = 1
        UC1系数 = 2
        UA2系数 = 3
        UB2系数 = 4
        UC2系数 = 5
        UAB1系数 = 6
        UBC1系数 = 7
        UCA1系数 = 8
        UAB2系数 = 9
        UBC2系数 = 10
        UCA2系数 = 11
        正常延时系数1 = 12
        正常延时系数2 = 13
        总数 = 14
    End Enum


    ''' <summary>
    ''' 41 positions, 0 to 40, the same length as RealTimeData(40). Adding a member moves 总数 past
    ''' that buffer's size unless the buffer grows too.
    ''' </summary>
    Public Enum Monitor
        保留0 = 0
        一路开关状态 = 1
        一路异常 = 2
        输出口状态 = 3
        保留4 = 4
        一路UAB = 5
        一路UBC = 6
        一路UCA = 7
        一路UA = 8
        一路UB = 9
        一路UC = 10
        一路UA相位 = 11
        一路UB相位 = 12
        一路UC相位 = 13
        一路频率 = 14
        保留 = 15
        二路UAB = 16
        二路UBC = 17
        二路UCA = 18
        二路UA = 19
        二路UB = 20
        二路UC = 21
        二路UA相位 = 22
        二路UB相位 = 23
        二路UC相位 = 24
        二路频率 = 25
        保留15 = 26
        一路电压正常延时时间 = 27
        二路电压正常延时时间 = 28
        ATS状态 = 29
        ATS状态延时值 = 30
        一路状态 = 31
        一路状态延时值 = 32
        二路状态 = 33
        二路状态延时值 = 34
        控制器型号 = 35   '用于区分遥信与遥调面板
        控制器软件版本 = 36   '软件版本号
        控制器硬件版本 = 37  '硬件版本级
        发布年 = 38
        发布月 = 39
        发布日 = 40
        总数 = 41
    End Enum

    '2000功能码 设置命令码地址
    Public Enum Config_2000
        ''' <summary>
        ''' 31 registers (总数 = 31) from 2000, ending at 2030, well before the 2200 block starts.
        ''' </summary>
        A电源电压正常延时时间 = 0
        A电源电压异常延时时间 = 1
        B电源电压正常延时时间 = 2
        B电源电压异常延时时间 = 3
        切换优先级设置 = 4
        系统类型设置 = 5
        交流供电模式 = 6
        额定电压 = 7
        电压过高使能 = 8
        电压过高阈值 = 9
        电压过高返回阈值 = 10
        保留11 = 11
        电压过低使能 = 12
        电压过低阈值 = 13
        电压过低返回阈值 = 14
        保留15 = 15
        额定频率 = 16
        过频使能 = 17
        过频阈值 = 18
        过频返回阈值 = 19
        保留20 = 20
        欠频使能 = 21
        欠频阈值 = 22
        欠频返回阈值 = 23
        保留24 = 24
        缺相监测使能 = 25
        逆相序监测使能 = 26
        电压互感器使能 = 27
        电压互感器初级电压 = 28
        电压互感器次级电压 = 29
        保留30 = 30
        总数 = 31
    End Enum
    '2200功能码 设置命令码地址
    Public Enum Config_2200
        合闸延时 = 0
        分闸延时 = 1
        开关转换间隔 = 2
        过转换延时 = 3
        再扣合闸延时 = 4
        再扣分闸延时 = 5
        开关类型设置_HAT552保留 = 6
        强制分断动作 = 7
        自投自复设置 = 8
        互为备用设置 = 9
        分闸输入使能_HAT552保留 = 10
        无分闸转换使能_HAT552保留 = 11
        总数 = 12
    End Enum
    ''' <summary>
    ''' This block is only 2 registers long, at 2400 and 2401.
    ''' </summary>
    Public Enum Config_2400
        发电机组开机延时时间 = 0
        发电机组停止延时时间 = 1
        总数 = 2
    End Enum
    ''' <summary>
    ''' 15 registers from 2600, ending at 2614, before the 3000 block.
    ''' </summary>
    Public Enum Config_2600
        定时开机使能设置 = 0
        定时开机帯载设置 = 1
        定时开机循环选择 = 2
        定时开机每月_日设置 = 3
        定时开机每周_设置 = 4
        定时开机时间小时 = 5
        定时开机时间分钟 = 6
        定时开机运行时间 = 7
        定时开机月选择 = 8
        保留9 = 9
        保留10 = 10
        保留11 = 11
        保留12 = 12
        保留13 = 13
        保留14 = 14
        总数 = 15
    End Enum

    '3000功能码 设置命令码地址
    Public Enum Config_3000
        可编程输入口1设置 = 0
        输入口1有效类型 = 1
        总数 = 2
    End Enum

    '3200功能码 设置命令码地址
    Public Enum Config_3200
        输出口1有效类型 = 0
        输出口1设置 = 1
        保留2 = 2
        保留3 = 3
        保留4 = 4
        保留5 = 5
        保留6 = 6
        保留7 = 7
        总数 = 8
    End Enum
    '3400功能码 设置命令码地址
    Public Enum Config_3400
        模块地址 = 0
        语言选择 = 1
        口令设置 = 2
        通信口1波特率 = 3
        通信口1停止位 = 4
        模块上电模式 = 5
        通信功能设置 = 6
        通信口校验位 = 7
        总数 = 8
    End Enum
    ''' <summary>
    ''' ModuleInfo's 20 entries match the 20-element ModuleData(19) buffer in Define_530P.
    ''' </summary>
    Public Enum ModuleInfo
        BootLoader版本 = 0
        BootLoader修订版本 = 1
        BootLoader发布年 = 2
        BootLoader发布月 = 3
        BootLoader发布日 = 4
        软件版本 = 5
        软件修订版本 = 6
        软件发布年 = 7
        软件发布月 = 8
        软件发布日 = 9
        硬件版本 = 10
        硬件修订版本 = 11
        硬件发布年 = 12
        硬件发布月 = 13
        硬件发布日 = 14
        产品名称 = 15
        产品型号 = 16
        模块ID低 = 17
        模块ID高 = 18
        保留0 = 19
        总数 = 20
    End Enum
#End Region
End Module
'---------------------------------------------------------------------------
