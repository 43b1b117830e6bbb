''' <summary>
''' Holds the shared program state: the receive buffer and flags used while reading Modbus data, the
''' BigConfig holders for the timer, system and module parameter blocks, fixed-length data buffers,
''' a display curve, and the structures for curve settings and alarm event records. Everything is a
''' Public member of a Module, so every form and routine reads and writes the same single copy.
''' </summary>
Module Define_530P

#Region "全局变量"
    '接收数据的数组
    Public InData() As UShort

    ' 定时器2中断标志位
    Public Tmr_Rxd_Flag As Boolean
    Public ReadModdataCount As Integer '读Modbus数据的次数,用于判断通讯成功与否

    '配置参数所在行的序号
    Public BigConfig_Timers As BigConfig
    Public BigConfig_System As BigConfig
    Public BigConfig_Module As BigConfig

    '输入口密码保护
    Public InPWAlert As New InPW

    Public IFWriteContrPassword As Boolean

    Public ModPassword As UShort
#End Region

#Region "数据缓冲区"
    ''' <summary>
    ''' Bounds 0 to 40 give 41 words, the same count as Monitor.总数 = 41, so each Monitor member
    ''' falls inside this buffer.
    ''' </summary>
    Public RealTimeData(40) As UShort
    ''' <summary>
    ''' Bounds 0 to 19 give 20 entries, matching ModuleInfo.总数 = 20.
    ''' </summary>
    Public ModuleData(19) As UShort
    ''' <summary>
    ''' Bounds 0 to 13 give 14 entries, one per Adjust member (Adjust.总数 = 14). JZDataBuf below has
    ''' the same length but holds Long.
    ''' </summary>
    Public JZSJData(13) As UShort
    Public JZDataBuf(13) As Long
#End Region

#Region "曲线结构体定义"
    Public Structure Curve
        Public Points() As Point
    End Structure

    Public DisCurve As Curve

#End Region

    ''' <summary>
    ''' &amp;H2710 is 10000 in decimal, a round number like the other block addresses in
    ''' Mod_Enum_530P.
    ''' </summary>
    Public Const EventAddr As UInteger = &H2710
    Public Const EventCount As UShort = 398
    ''' <summary>
    ''' Declared without bounds, so it stays Nothing until some code sizes it, and indexing it
    ''' before then throws.
    ''' </summary>
    Public EventRecord() As _EventRecord
#Region "控制参数定义"
    Public Structure _Config_string
        Public 控制器描述1 As String
        Public 控制器描述2 As String
    End Structure
    Public Config_string As _Config_string
#End Region

#Region "曲线定义功能参数定义"
    Public Enum _Curve_DefineName
        自定义电阻曲线 = 0
        自定义4_20mA = 1
        自定义0_5V = 2
        自定义电流电压曲线 = 3
    End Enum

    Public Enum _Curve_Type
        温度 = 0
        油压 = 1
        液位 = 2
    End Enum

    Public Structure _CurveDefine
        Public Curve_Pro As Boolean
        Public Curve_Pro_BaseX As Int32 '保留
        Public Curve_Pro_BaseY As Int32 '保留
        Public Curve_Type As _Curve_Type
        Public Curve_User As Boolean
        Public Curve_DefineName As _Curve_DefineName
        Public Curve_Index As Byte
        Public Curve_Name As String
        Public Curve_Caption As String
    End Structure

    Public CurveDefine As _CurveDefine
#End Region

    Public ContrPassword As UShort = &H13E


#Region "报警记录信息定义"
    ''' <summary>
    ''' Every field is a String, so numeric values such as voltages or speed must be parsed before
    ''' any arithmetic.
    ''' </summary>
    Public Structure _EventRecord
        Public EventType As String
        Public EventItem As String
        Public EventDate As String
        Public EventTime As String
        Public 市电UAB As String
        Public 市电UBC As String
        Public 市电UCA As String
        Public 市电频率 As String
        Public 发电UAB As String
        Public 发电UBC As String
        Public 发电UCA As String
        Public 发电频率 As String
        Public A相电流 As String
        Public B相电流 As String
        Public C相电流 As String
        Public 水温温度值 As String
        Public 油压值 As String
        Public 液位值 As String
        Public 转速 As String
        Public 电池电压 As String
        Public 有功功率 As String

    End Structure
#End Region


End Module
