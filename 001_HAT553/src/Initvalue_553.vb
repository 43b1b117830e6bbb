' Sets the factory default for every settings register of the controller, then wraps each default
' array in a BigConfig together with its base address and register count. SetInitvalue fills the
' seven arrays in address order, and each index follows the matching Config_ enum in Mod_Enum_553.
' Only after all the arrays are filled does it build the BigConfig_ fields declared in Define_553.
' One branch picks the switch-type default from whatever InitValue(0) holds when the routine runs.
Imports NorleNix.Common

Module Initvalue_553
    ''' <summary>
    ''' Each declared upper bound is one less than its enum's 总数, because VB array bounds are
    ''' inclusive. For example, (30) gives 31 slots for Config_2000.总数 = 31, so any change to an
    ''' enum's length needs the same change here.
    ''' </summary>
    Public InitValue_Config_2000(30) As UInt16
    Public InitValue_Config_2200(12) As UInt16
    Public InitValue_Config_2400(1) As UInt16
    Public InitValue_Config_2600(14) As UInt16
    Public InitValue_Config_3000(1) As UInt16
    Public InitValue_Config_3200(7) As UInt16
    Public InitValue_Config_3400(7) As UInt16

    ''' <summary>
    ''' Thresholds are percentages of the rated values, and each return threshold lies inside its
    ''' trip threshold, which gives hysteresis. With a 220 V rating, over-voltage trips at 120% =
    ''' 264 V and clears at 115% = 253 V. Under-voltage trips at 80% = 176 V and clears at 85% = 187
    ''' V. Frequency uses 110/104 and 90/96 in the same way.
    ''' </summary>
    Public Sub SetInitvalue()
        '=======================================================
        'A电源电压正常延时时间(0～999s)
        InitValue_Config_2000(0) = 10
        'A电源电压异常延时时间(0～999s)
        InitValue_Config_2000(1) = 5
        'B电源电压正常延时时间(0～999s)
        InitValue_Config_2000(2) = 10
        'B电源电压异常延时时间(0～999s)
        InitValue_Config_2000(3) = 5
        '切换优先级设置
        '0---A电源优先
        '1---不切换
        '2---B电源优先
        InitValue_Config_2000(4) = 0
        '系统类型设置
        '0---三相四线
        '1---三相三线
        InitValue_Config_2000(5) = 0
        '交流供电模式
        '0---交流供电模式
        '1---直流供电模式
        InitValue_Config_2000(6) = 0
        '额定电压
        '50-750(单位V)
        InitValue_Config_2000(7) = 220
        '电压过高使能(0-1)
        InitValue_Config_2000(8) = 1
        '电压过高阈值(1-200%)
        InitValue_Config_2000(9) = 120
        '电压过高返回阈值(0-199%)
        InitValue_Config_2000(10) = 115
        '保留
        InitValue_Config_2000(11) = 0
        '电压过低使能(0-1)
        InitValue_Config_2000(12) = 1
        '电压过低阈值(1-200%)
        InitValue_Config_2000(13) = 80
        '电压过低返回阈值(1-200%)
        InitValue_Config_2000(14) = 85
        '保留
        InitValue_Config_2000(15) = 0
        '额定频率(10～750)
        InitValue_Config_2000(16) = 500
        '过频使能(0～1)
        InitValue_Config_2000(17) = 1
        '过频阈值(0～200)
        InitValue_Config_2000(18) = 110
        '过频返回阈值(0～200)
        InitValue_Config_2000(19) = 104
        '保留
        InitValue_Config_2000(20) = 0
        '欠频使能(0～1)
        InitValue_Config_2000(21) = 1
        '欠频阈值(0～200)
        InitValue_Config_2000(22) = 90
        '欠频返回阈值(0～200)
        InitValue_Config_2000(23) = 96
        '保留
        InitValue_Config_2000(24) = 0
        '缺相监测使能
        '0---禁止
        '1---使能
        InitValue_Config_2000(25) = 1
        '逆相序监测使能
        '0---禁止
        '1---使能
        InitValue_Config_2000(26) = 1
        '电压互感器使能
        '0---不使用电压互感器
        '1---使用电压互感器
        InitValue_Config_2000(27) = 0
        '电压互感器初级电压(0,100-65535)10%-100%
        InitValue_Config_2000(28) = 100
        '电压互感器次级电压(0,100-65535)100V-6535V
        InitValue_Config_2000(29) = 100
        '保留
        InitValue_Config_2000(30) = 0

        '=======================================================
        '合闸延时（50-2000，单位ms）
        InitValue_Config_2200(00) = 50
        '分闸延时（50-2000，单位ms）
        InitValue_Config_2200(01) = 50
        '开关转换间隔（1-3600，单位:s，扩展）
        InitValue_Config_2200(02) = 1
        '过转换延时设置（0-999，单位：s）
        InitValue_Config_2200(03) = 0
        '再扣合闸延时（0-999，单位：s）
        InitValue_Config_2200(04) = 10
        '再扣分闸延时（0-999，单位：s）
        InitValue_Config_2200(05) = 10
        '开关类型设置
        '0---NC
        '1---NO
        '2---2位置
        If InitValue(0) = "HAT552" Then
            ' Chosen only when InitValue(0) equals "HAT552"; 2 is the two-position type in the
            ' list above.
            InitValue_Config_2200(06) = 2
        Else
            ' Any other InitValue(0) gets code 0, NC.
            InitValue_Config_2200(06) = 0     'NC
        End If
        '强制分断动作（0~4）
        '0---无分闸和合闸输出
        '1---分闸输出，使ATS各路分开
        '2---合闸输出，使ATS各路合到A
        '3---发出ATS无分闸转换报警
        '4---分闸输出，使ATS各路分开，发出ATS无分闸转换报警
        InitValue_Config_2200(07) = 0
        '自投自复设置(0-1)
        InitValue_Config_2200(08) = 1
        '互为备用设置(0-1) 
        InitValue_Config_2200(09) = 1
        '分闸输入使能(0-1)
        InitValue_Config_2200(10) = 0
        '无分闸转换使能
        InitValue_Config_2200(11) = 0
        '上电等待鉴别完成使能
        InitValue_Config_2200(12) = 0

        '=======================================================
        '发电机开机延时时间(0-999)
        InitValue_Config_2400(00) = 1
        '发电机停机延时时间(0-999)
        InitValue_Config_2400(01) = 5
        '=========================================================
        '定时开机使能设置(0-1)
        InitValue_Config_2600(00) = 0
        '定时开机带载设置(0-1)
        InitValue_Config_2600(01) = 0
        '定时开机循环选择(0-2)
        InitValue_Config_2600(02) = 0
        '定时开机每月_日设置(0-31)
        InitValue_Config_2600(03) = 1
        '定时开机每周_设置(0-7)
        InitValue_Config_2600(04) = 1
        '定时开机时间小时(0-23)
        InitValue_Config_2600(05) = 0
        '定时开机时间分钟(0-59)
        InitValue_Config_2600(06) = 0
        '定时开机运行时间(0-500)1min
        InitValue_Config_2600(07) = 30
        '定时开机月选择(Bit0~11:月份)
        InitValue_Config_2600(08) = 4095
        ' Slots 9 to 14 are the reserved members 保留9 to 保留14 of Config_2600 and are filled with
        ' 65535, which has all sixteen bits set. The month mask just above uses 4095, which has
        ' bits 0 to 11 set and so selects all twelve months.
        InitValue_Config_2600(09) = 65535
        InitValue_Config_2600(10) = 65535
        InitValue_Config_2600(11) = 65535
        InitValue_Config_2600(12) = 65535
        InitValue_Config_2600(13) = 65535
        InitValue_Config_2600(14) = 65535

        '输入口1设置
        '0:无效
        '1:风机过载互锁
        InitValue_Config_3000(00) = 0

        '输入口1有效类型
        '0:常开
        '1:常闭
        InitValue_Config_3000(01) = 0
        '=========================================================
        '输出口1有效类型
        '0:常开
        '1:常闭
        InitValue_Config_3200(00) = 0

        '输出口1设置
        '0---无效
        '1---报警输出
        InitValue_Config_3200(01) = 1

        '输出口2有效类型
        '0:常开
        '1:常闭
        InitValue_Config_3200(02) = 1

        '输出口2设置
        '0---无效
        '1~15---公共报警
        InitValue_Config_3200(03) = 16

        ' Slots 4 to 7 are the reserved members 保留4 to 保留7 of Config_3200 and default to 0.
        InitValue_Config_3200(04) = 0
        InitValue_Config_3200(05) = 0
        InitValue_Config_3200(06) = 0
        InitValue_Config_3200(07) = 0
        '=========================================================
        '模块地址（1-247）
        InitValue_Config_3400(00) = 1
        '语言选择 
        '0---中文
        '1---繁体
        InitValue_Config_3400(01) = 0
        '口令设置（0-9999）
        InitValue_Config_3400(02) = 1234
        '通信口1波特率
        '1:1200
        '2:2400
        '3:4800
        '4:9600
        InitValue_Config_3400(03) = 2
        '通信口1停止位
        '1:1停止位
        '2:2停止位
        InitValue_Config_3400(04) = 2
        '模块上电模式
        '0---正常上电
        '1---全区上电
        InitValue_Config_3400(05) = 0
        '通信功能设置
        '0---通信口1和通信口2都为SMARTGEN协议
        '1---通信口1为SMARTGEN协议，通信口2为MODBUS协议
        '2---通信口1为MODBUS协议，通信口2为SMARTGEN协议
        '3---通信口1和通信口2都为MODBUS协议
        InitValue_Config_3400(06) = 0
        '通信口校验位
        '0:无校验
        '1:奇校验
        '2:偶校验
        InitValue_Config_3400(07) = 0
        '=======================================================
        BigConfig_2000 = New BigConfig(InitValue_Config_2000, Mod_Enum_553.Addr_Config_2000, Mod_Enum_553.Config_2000.总数, "Config_2000")
        ' Each block gets its default array, its base register address and its register count
        ' taken from the enum's 总数. For example, Config_2200 starts at 2200 with 13 registers, so
        ' it covers 2200 to 2212. The last argument is the block's name as a string.
        BigConfig_2200 = New BigConfig(InitValue_Config_2200, Mod_Enum_553.Addr_Config_2200, Mod_Enum_553.Config_2200.总数, "Config_2200")
        BigConfig_2400 = New BigConfig(InitValue_Config_2400, Mod_Enum_553.Addr_Config_2400, Mod_Enum_553.Config_2400.总数, "Config_2400")
        BigConfig_2600 = New BigConfig(InitValue_Config_2600, Mod_Enum_553.Addr_Config_2600, Mod_Enum_553.Config_2600.总数, "Config_2600")
        BigConfig_3000 = New BigConfig(InitValue_Config_3000, Mod_Enum_553.Addr_Config_3000, Mod_Enum_553.Config_3000.总数, "Config_3000")
        BigConfig_3200 = New BigConfig(InitValue_Config_3200, Mod_Enum_553.Addr_Config_3200, Mod_Enum_553.Config_3200.总数, "Config_3200")
        ' The Config_3400 defaults give module address 1, code 2 = 2400 baud, two stop bits, no
        ' parity and password 1234, which is within the 0 to 9999 range noted above.
        BigConfig_3400 = New BigConfig(InitValue_Config_3400, Mod_Enum_553.Addr_Config_3400, Mod_Enum_553.Config_3400.总数, "Config_3400")
    End Sub
End Module
