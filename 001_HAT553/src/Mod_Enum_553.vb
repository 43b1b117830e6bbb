''' <summary>
''' Names the controller's register map: the base address of each data block and, for each block, an
''' enum whose member values are the positions within that block. Most enums end with a 总数 member,
''' and the buffers in Define_553 and the default arrays in Initvalue_553 are sized to match it.
''' Because of this, member order, including the reserved members, fixes each item's position, and
''' inserting or removing a member shifts every later value and changes 总数.
''' </summary>
Module Mod_Enum_553
    '模块地址
    Public Addr_ModuleInfo As UInt16 = 9900
    '测控
    Public Addr_JianKong As UInt16 = 0

    'Monitor
    Public Addr_Monitor As UInt16 = 1000

    'Fun_05
    Public Addr_Fun_05 As UInt16 = 15000


    ''  ＊控制器＊ 
    Public Addr_Config_2000 As UInt16 = 2000
    ''' <summary>
    ''' The Config blocks are at least 200 apart, more than any of them needs: the largest,
    ''' Config_2000, has 31 registers and ends at 2030.
    ''' </summary>
    Public Addr_Config_2200 As UInt16 = 2200
    Public Addr_Config_2400 As UInt16 = 2400
    Public Addr_Config_2600 As UInt16 = 2600
    ''  ＊传感器＊
    Public Addr_Config_3000 As UInt16 = 3000
    ''  ＊输入输出＊ 
    Public Addr_Config_3200 As UInt16 = 3200
    ''  ＊通用＊ 
    Public Addr_Config_3400 As UInt16 = 3400

    ''  ＊校准＊ 
    Public Addr_Adjust_9000 As UInt16 = 9000

    ''' <summary>
    ''' Positions 0 to 19; 总数 = 20 matches the 20 slots of ModuleData. 模块ID低 and 模块ID高 sit at 17 and
    ''' 18.
    ''' </summary>
    Public Enum ModuleInfo
        BootLoader版本
        BootLoader修订版本
        BootLoader发布年
        BootLoader发布月
        BootLoader发布日
        软件版本
        软件修订版本
        软件发布年
        软件发布月
        软件发布日
        硬件版本
        硬件修订版本
        硬件发布年
        硬件发布月
        硬件发布日
        产品名称
        产品型号
        模块ID低
        模块ID高
        保留0
        总数
    End Enum


    ''  1. 监控功能
    ''0、开关量输入输出
    Public Enum JianKong
        ''' <summary>
        ''' One member per switch-state word; 总数 = 8 equals the number of slots in RealTimeByteData.
        ''' </summary>
        JianKong0

        JianKong1
        JianKong2
        JianKong3
        JianKong4
        JianKong5
        JianKong6
        JianKong7
        总数
    End Enum
    ''' <summary>
    ''' Each JianKongN enum lists positions 0 to 15 and ends with 总数 = 16, one position for each bit
    ''' of a UInt16. Unused positions are held by 保留 members so that the named ones keep their
    ''' place: for example, 音响报警 is 6 and 自动模式 is 8.
    ''' </summary>
    Public Enum JianKong0
        公共报警
        公共警告报警
        公共故障报警
        保留3
        保留4
        保留5


        音响报警
        转换输出
        自动模式
        保留9
        A电源优先
        B电源优先
        保留12
        保留13
        保留14
        发电机组开机输出

        总数
    End Enum
    Public Enum JianKong1
        A电源电压正常
        A电源电压异常
        A电源电压瞬时异常
        保留3
        保留4
        保留5
        保留6
        A电源发电机组开机输出
        A电源电压无
        A电源电压过高
        A电源电压过低
        A电源频率过高
        A电源频率过低
        A电源缺相
        A电源逆相序
        保留15
        总数
    End Enum
    Public Enum JianKong2
        B电源电压正常
        B电源电压异常
        B电源电压瞬时异常
        保留3
        保留4
        保留5
        保留6
        B电源发电机组开机输出
        B电源电压无
        B电源电压过高
        B电源电压过低
        B电源频率过高
        B电源频率过低
        B电源缺相
        B电源逆相序
        保留15
        总数
    End Enum
    Public Enum JianKong3
        开关转换失败
        A电源合闸失败
        A电源分闸失败
        B电源合闸失败
        B电源分闸失败
        保留5
        保留6
        保留7
        保留8
        保留9
        强制分断故障报警
        A发电机组故障
        B发电机组故障
        开关脱扣报警
        AB同时合闸故障
        保留15
        总数
    End Enum
    Public Enum JianKong4
        保留0
        保留1
        强制分断警告
        保留3
        保留4
        保留5
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        保留12
        保留13
        保留14
        保留15
        总数
    End Enum
    Public Enum JianKong5
        可编程输入口1状态
        保留1
        保留2
        保留3
        保留4
        保留5
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        保留12
        A电源开关合闸状态
        B电源开关合闸状态
        保留15
        总数
    End Enum
    Public Enum JianKong6
        可编程输出口1状态
        可编程输出口2状态
        保留2
        保留3
        加热继电器输出状态
        保留5
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        A电源合闸控制输出
        A电源分闸控制输出_HAT552保留
        B电源合闸控制输出
        B电源分闸控制输出_HAT552保留
        总数
    End Enum
    ''' <summary>
    ''' In this enum, the members named 保留0 and 保留1 sit at positions 12 and 13, so a reserved name
    ''' here does not give its position.
    ''' </summary>
    Public Enum JianKong7
        手动试机A
        手动试机B
        远端开机输入
        A电源主用输入
        B电源主用输入
        强制分断输入
        远端开机带载
        远端开机不带载
        市电异常开机
        定时开机
        循环模式开机
        均衡运行模式开机
        保留0
        保留1
        定时不开机
        自投自复
        总数
    End Enum
    ''' <summary>
    ''' 总数 = 76 equals the 76 slots of RealTimeData. Values 0 to 19 cover the two sets of voltages,
    ''' phases and frequency, 34 to 41 the status words, 43 to 49 the clock, and 72 to 74 the
    ''' battery and temperatures.
    ''' </summary>
    Public Enum Monitor
        UAB1
        UBC1
        UCA1
        UA1
        UB1
        UC1
        UA1相位
        UB1相位
        UC1相位
        频率1
        UAB2
        UBC2
        UCA2
        UA2
        UB2
        UC2
        UA2相位
        UB2相位
        UC2相位
        频率2
        保留20
        保留21
        保留22
        保留23
        保留24
        保留25
        保留26
        保留27
        保留28
        保留29
        保留30
        保留31
        保留32
        保留33

        A电压状态
        A电压状态延时
        B电压状态
        B电压状态延时

        发电机组状态
        发电机组状态延时
        ATS状态
        ATS状态延时
        保留42

        控制器时间年
        控制器时间月
        控制器时间日
        控制器时间星期
        控制器时间时
        控制器时间分
        控制器时间秒
        保留50
        保留51
        保留52
        保留53

        当前已连续供电时间小时
        当前已连续供电时间分钟
        当前已连续供电时间秒钟
        上次连续供电时间小时
        上次连续供电时间分钟
        上次连续供电时间秒钟
        ''' <summary>
        ''' Wide counters take two words, low first and then high. For example, S1 hours are at 60
        ''' and 61, and the S1 closing count is at 68 and 69.
        ''' </summary>
        S1累计供电时间小时低位
        S1累计供电时间小时高位
        S1累计供电时间分钟
        S1累计供电时间秒钟
        S2累计供电时间小时低位
        S2累计供电时间小时高位
        S2累计供电时间分钟
        S2累计供电时间秒钟
        S1累计合闸次数低位
        S1累计合闸次数高位
        S2累计合闸次数低位
        S2累计合闸次数高位

        '电池电压
        电池电压

        '单片机温度
        单片机温度
        液晶温度
        保留75
        总数
    End Enum
    ''' <summary>
    ''' Has no 总数 member; its sixteen values run 0 to 15 in order, and the 保留10, 保留11, 保留14 and 保留15
    ''' names match their positions.
    ''' </summary>
    Public Enum Fun_05
        遥控A电源合闸
        遥控分闸
        遥控B电源合闸
        遥控2路分闸
        自动_手动
        A主用状态设置
        B主用状态设置
        报警复位
        遥控发电机组1开机
        遥控发电机组1停机
        保留10
        保留11
        遥控输出口1输出
        遥控输出口2输出
        保留14
        保留15

    End Enum
    ''' <summary>
    ''' 总数 = 14 matches the 14 slots of JZCSData, JZSJData and JZDataBuf; 保留15 sits at position 13,
    ''' not 15.
    ''' </summary>
    Public Enum Adjust
        UAB1系数
        UBC1系数
        UCA1系数
        UAB2系数
        UBC2系数
        UCA2系数
        UA1系数
        UB1系数
        UC1系数
        UA2系数
        UB2系数
        UC2系数
        电池电压系数
        保留15
        总数
    End Enum
    ''' <summary>
    ''' The trailing numbers are the member values, and each is also the index in
    ''' InitValue_Config_2000 that holds that member's default; 总数 = 31.
    ''' </summary>
    Public Enum Config_2000
        A电源电压正常延时时间 '0
        A电源电压异常延时时间 '1
        B电源电压正常延时时间 '2
        B电源电压异常延时时间 '3
        切换优先级设置         '4
        系统类型设置           '5
        交流供电模式           '6
        额定电压               '7
        电压过高使能           '8
        电压过高阈值           '9
        电压过高返回阈值       '10
        保留11
        电压过低使能           '12
        电压过低阈值           '13
        电压过低返回阈值       '14
        保留15
        额定频率               '16
        过频使能               '17
        过频阈值               '18
        过频返回阈值           '19
        保留20
        欠频使能               '21
        欠频阈值               '22
        欠频返回阈值           '23
        保留24
        缺相监测使能           '25
        逆相序监测使能         '26
        电压互感器使能         '27
        电压互感器初级电压     '28
        电压互感器次级电压     '29
        保留30
        总数                   '31
    End Enum
    ''' <summary>
    ''' The names of members 6, 10 and 11 mark them as reserved for HAT552, yet SetInitvalue still
    ''' writes a default to each, and member 6 takes a special default when the model string is
    ''' "HAT552".
    ''' </summary>
    Public Enum Config_2200
        合闸延时           '0
        分闸延时           '1
        开关转换间隔       '2
        过转换延时         '3
        再扣合闸延时       '4
        再扣分闸延时       '5
        开关类型设置_HAT552保留       '6
        强制分断动作       '7
        自投自复设置       '8
        互为备用设置       '9
        分闸输入使能_HAT552保留       '10
        无分闸转换使能_HAT552保留           '11
        上电等待鉴别完成使能     '12
        总数
    End Enum
    Public Enum Config_2400
        发电机组开机延时时间        '0
        发电机组停止延时时间        '1
        总数
    End Enum
    ''' <summary>
    ''' 总数 = 15; after the month mask at 8, the six reserved slots 保留9 to 保留14 fill positions 9 to
    ''' 14.
    ''' </summary>
    Public Enum Config_2600
        定时开机使能设置 '0
        定时开机帯载设置 '1
        定时开机循环选择 '2
        定时开机每月_日设置 '3
        定时开机每周_设置 '4
        定时开机时间小时 '5
        定时开机时间分钟 '6
        定时开机运行时间 '7
        定时开机月选择 '8
        保留9
        保留10
        保留11
        保留12
        保留13
        保留14
        总数 '15
    End Enum
    Public Enum Config_3000
        可编程输入口1设置 '0
        输入口1有效类型   '1
        总数
    End Enum
    Public Enum Config_3200
        输出口1有效类型   '0
        输出口1设置       '1
        输出口2有效类型   '2
        输出口2设置       '3
        保留4
        保留5
        保留6
        保留7
        总数
    End Enum
    ''' <summary>
    ''' Eight positions, 0 to 7, one for each slot of InitValue_Config_3400.
    ''' </summary>
    Public Enum Config_3400
        模块地址          '0
        语言选择          '1
        口令设置          '2
        通信口1波特率     '3
        通信口1停止位     '4
        模块上电模式      '5
        通信功能设置      '6
        通信口校验位      '7
        总数
    End Enum

End Module
