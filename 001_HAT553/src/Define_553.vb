''' <summary>
''' Holds the program-wide state: buffers for live values, switch states, module information and
''' calibration data, text event records, curve settings, passwords and the seven BigConfig settings
''' blocks. The fixed buffer sizes line up with the 总数 members of the enums in Mod_Enum_553. The
''' BigConfig_ fields are assigned only by SetInitvalue in Initvalue_553.
''' </summary>
Module Define_553
    Public ReadModdataCount As Integer
    Public Tmr_Rxd_Flag As Boolean

    Public Const EventAddr As UInt32 = 10000               '事件记录地址
    Public Const EventCount As UInt16 = 398

    ''' <summary>
    ''' Indices 0 to 75 give 76 slots, the same as Monitor.总数, so there is one element for each
    ''' Monitor position.
    ''' </summary>
    Public RealTimeData(75) As UInt16                       '实时数据,由监控和遥测组成
    ''' <summary>
    ''' Eight slots, matching JianKong.总数; each JianKongN enum has sixteen positions, one for each
    ''' bit of a UInt16 element.
    ''' </summary>
    Public RealTimeByteData(7) As UInt16                    '实时数据,由所有的开关量组成
    ''' <summary>
    ''' Twenty slots, equal to ModuleInfo.总数.
    ''' </summary>
    Public ModuleData(19) As UInt16                         '模块信息
    ''' <summary>
    ''' Declared without bounds, so it holds no elements until it is sized with ReDim, and indexing
    ''' it before then throws.
    ''' </summary>
    Public EventRecord() As _EventRecord                    '事件纪录
    Public InPWAlert As New InPW                            '输入密码
    Public IFWriteContrPassword As Boolean
    Public ContrPassword As UInt16 = 318                    '控制器A口令
    Public ModPassword As UInt16
    Public CurveDefine As _CurveDefine                      '曲线类型,包括所有的传感器曲线
    Public DisCurve As Curve
    Public InData() As UInt16                               '定值组态可编程输入个数
    ''' <summary>
    ''' JZCSData, JZSJData and JZDataBuf each have 14 slots, the same count as Adjust.总数.
    ''' </summary>
    Public JZCSData(13) As UInt16                           '记忆参数
    Public JZSJData(13) As UInt16                           '记忆数据
    Public JZDataBuf(13) As Int64
    Public Config_string As _Config_string                  '文本类型的组态数据

    ''' <summary>
    ''' Each block is built by SetInitvalue from its default array, base address and register count;
    ''' until that call these fields hold only their type's default value.
    ''' </summary>
    Public BigConfig_2000 As BigConfig                      '定值组态
    Public BigConfig_2200 As BigConfig                      '定值组态
    Public BigConfig_2400 As BigConfig                      '定值组态
    Public BigConfig_2600 As BigConfig                      '定值组态
    Public BigConfig_3000 As BigConfig                      '定值组态
    Public BigConfig_3200 As BigConfig                      '定值组态
    Public BigConfig_3400 As BigConfig                      '定值组态


    Public Structure _CurveDefine
        Dim Curve_DefineName As _Curve_DefineName           '自定义曲线名称
        Dim Curve_Index As Byte                             '自定义曲线编号
        Dim Curve_Name As String                            '自定义曲线名称
        Dim Curve_Caption As String                         '自定义曲线标头
        Dim Curve_Pro As Boolean                            '比例曲线标志
        Dim Curve_Pro_BaseX As Int32                        '比例曲线标准点X
        Dim Curve_Pro_BaseY As Int32                        '比例曲线标准点Y
        Dim Curve_Type As _Curve_Type                       '曲线类型
        Dim Curve_User As Boolean                           '是否使用自定义曲线
    End Structure

    Public Structure Curve
        Dim Points() As Drawing.Point
    End Structure


    Public Enum _Curve_Type
        温度
        油压
        液位
    End Enum
    Public Enum _Curve_DefineName
        自定义电阻曲线
        自定义4_20mA
        自定义0_5V
        自定义电流电压曲线
    End Enum

    Public Structure _Config_string
        Dim 控制器描述1 As String
        Dim 控制器描述2 As String
    End Structure

    ''' <summary>
    ''' Every field is a String, so each record keeps its readings as text rather than as numbers.
    ''' </summary>
    Public Structure _EventRecord
        Dim EventType As String                         '事件类型,报警,动作,复位
        Dim EventItem As String                         '事件内容
        Dim EventDate As String                         '事件所在的日期
        Dim EventTime As String                         '事件所在的时刻
        Dim 市电UAB As String
        Dim 市电UBC As String
        Dim 市电UCA As String
        Dim 市电频率 As String
        Dim 发电UAB As String
        Dim 发电UBC As String
        Dim 发电UCA As String
        Dim 发电频率 As String
        Dim A相电流 As String
        Dim B相电流 As String
        Dim C相电流 As String
        Dim 水温温度值 As String
        Dim 油压值 As String
        Dim 液位值 As String
        Dim 转速 As String
        Dim 电池电压 As String
        Dim 有功功率 As String
    End Structure



End Module
