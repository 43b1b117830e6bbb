' Builds the default value tables for each parameter block and wraps the timer, system and module
' tables in BigConfig objects. Each array is sized from its enum's 总数 member, so every enum member
' indexes its own slot. SetInitvalue must run before Define_530P.BigConfig_Timers,
' BigConfig_System or BigConfig_Module are used, because those fields stay Nothing until it
' assigns them. The Output defaults are filled but not wrapped in a BigConfig here, and the
' remaining tables are only sized.
Imports HAT530P.Mod_Enum_530P
Module Initvalue_530P

    ''' <summary>
    ''' A bound of 总数 - 1 gives exactly 总数 elements: Config_Timers.总数 = 12 yields indices 0 to 11.
    ''' </summary>
    Public InitValue_Config_Timers(Config_Timers.总数 - 1) As UShort
    Public InitValue_Config_System(Config_System.总数 - 1) As UShort
    ''' <summary>
    ''' Config_Input.总数 is 0, so the upper bound is -1 and this is a zero-length array with no valid
    ''' index.
    ''' </summary>
    Public InitValue_Config_Input(Config_Input.总数 - 1) As UShort
    Public InitValue_Config_Output(Config_Output.总数 - 1) As UShort
    Public InitValue_Config_Module(Config_Module.总数 - 1) As UShort
    ''' <summary>
    ''' SetInitvalue writes no slot of the 2000 to 3400 tables, so every element keeps the UShort
    ''' default of 0.
    ''' </summary>
    Public InitValue_Config_2000(Config_2000.总数 - 1) As UShort
    Public InitValue_Config_2200(Config_2200.总数 - 1) As UShort
    Public InitValue_Config_2400(Config_2400.总数 - 1) As UShort
    Public InitValue_Config_2600(Config_2600.总数 - 1) As UShort
    Public InitValue_Config_3000(Config_3000.总数 - 1) As UShort
    Public InitValue_Config_3200(Config_3200.总数 - 1) As UShort
    Public InitValue_Config_3400(Config_3400.总数 - 1) As UShort

    ''' <summary>
    ''' Writes defaults by enum index, then constructs the three BigConfig objects. Each later call
    ''' replaces those fields with new instances built from the same arrays.
    ''' </summary>
    Public Sub SetInitvalue()

        '定时器设置
        InitValue_Config_Timers(Config_Timers.一路电压异常延时时间) = 5
        InitValue_Config_Timers(Config_Timers.二路电压异常延时时间) = 5
        InitValue_Config_Timers(Config_Timers.发电机组开机延时) = 1
        InitValue_Config_Timers(Config_Timers.发电机组停机延时) = 90
        InitValue_Config_Timers(Config_Timers.合闸延时) = 50
        InitValue_Config_Timers(Config_Timers.分闸延时) = 50
        InitValue_Config_Timers(Config_Timers.过转换延时) = 0
        InitValue_Config_Timers(Config_Timers.开关转换间隔) = 1
        InitValue_Config_Timers(Config_Timers.自投自复) = 1
        InitValue_Config_Timers(Config_Timers.保留9) = 10
        InitValue_Config_Timers(Config_Timers.保留10) = 1
        InitValue_Config_Timers(Config_Timers.保留11) = 5

        '系统设置
        InitValue_Config_System(Config_System.供电系统) = 0
        InitValue_Config_System(Config_System.额定电压) = 230
        InitValue_Config_System(Config_System.额定频率) = 500
        InitValue_Config_System(Config_System.过压使能) = 1
        ' Each return value sits two units inside its threshold on the normal side. Over-voltage
        ' trips at 115 and returns at 113, and under-voltage trips at 75 and returns at 77, which
        ' leaves a small band between trip and return. The frequency pairs follow the same
        ' pattern: 110/104 and 90/96.
        InitValue_Config_System(Config_System.过压阈值) = 115
        InitValue_Config_System(Config_System.过压返回值) = 113
        InitValue_Config_System(Config_System.过压延时值) = 0
        InitValue_Config_System(Config_System.保留7) = 1
        InitValue_Config_System(Config_System.欠压阈值) = 75
        InitValue_Config_System(Config_System.欠压返回值) = 77
        InitValue_Config_System(Config_System.欠压延时值) = 0
        InitValue_Config_System(Config_System.过频使能) = 0
        InitValue_Config_System(Config_System.过频阈值) = 110
        InitValue_Config_System(Config_System.过频返回值) = 104
        InitValue_Config_System(Config_System.过频延时值) = 3
        InitValue_Config_System(Config_System.欠频使能) = 0
        InitValue_Config_System(Config_System.欠频阈值) = 90
        InitValue_Config_System(Config_System.欠频返回值) = 96
        InitValue_Config_System(Config_System.欠频延时值) = 3
        InitValue_Config_System(Config_System.缺相监测使能) = 1
        InitValue_Config_System(Config_System.逆相序监测使能) = 0
        ' Every Config_System member from 0 to 22 gets a value here, so no system slot is left at
        ' 0 by omission.
        InitValue_Config_System(Config_System.保留21) = 1
        InitValue_Config_System(Config_System.保留22) = 1

        '输出口设置
        InitValue_Config_Output(Config_Output.输出口1设置) = 20
        InitValue_Config_Output(Config_Output.输出口2设置) = 23
        InitValue_Config_Output(Config_Output.保留2) = 0
        InitValue_Config_Output(Config_Output.保留3) = 0
        InitValue_Config_Output(Config_Output.保留4) = 0
        InitValue_Config_Output(Config_Output.保留5) = 0


        '模块设置
        InitValue_Config_Module(Config_Module.切换优先级设置) = 0
        InitValue_Config_Module(Config_Module.模块地址) = 1
        InitValue_Config_Module(Config_Module.自动_手动) = 0
        InitValue_Config_Module(Config_Module.分断位设置) = 0
        InitValue_Config_Module(Config_Module.停止位) = 0

        ' The BigConfig objects are built after all the fills, so each array is already populated
        ' when it is handed over. Each call pairs a table with its block start address
        ' (Addr_Timers = &H3E8 = 1000, Addr_System = &H44C = 1100, Addr_Module = &H640 = 1600),
        ' its 总数 count and a name string.
        Define_530P.BigConfig_Timers = New BigConfig(InitValue_Config_Timers, Addr_Timers, Config_Timers.总数, "Config_Timers")
        Define_530P.BigConfig_System = New BigConfig(InitValue_Config_System, Addr_System, Config_System.总数, "Config_System")
        Define_530P.BigConfig_Module = New BigConfig(InitValue_Config_Module, Addr_Module, Config_Module.总数, "Config_Module")

    End Sub
End Module
'======================================================
