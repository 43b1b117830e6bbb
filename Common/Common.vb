'公共部分：两个委托、通讯命令、全局变量和窗口辅助函数，编译进每个程序
Namespace Global.NorleNix.Common
    Public Delegate Sub De_Set_fr_From()
    Public Delegate Sub De_ChangeTreeview()

    Public Module Common
#Region "通讯命令"
        ''' <summary>
        ''' The window sets these requests, and Main_BigCycle clears each one once it is served.
        ''' Because this is a structure, assigning New _ComCmd clears them all at once.
        ''' </summary>
        Public Structure _ComCmd
            Public RConfig As Boolean           '读配置
            Public WConfig As Boolean           '写配置
            Public RMonitorConfig As Boolean    '监控时读模块设置
            Public ReadJZData As Boolean        '读校准
            Public WritePicture As Boolean      '写图片
            ''' <summary>
            ''' 0 means no calibration write is pending.
            ''' </summary>
            Public WriteJZData As Integer       '写校准的起始地址
            ''' <summary>
            ''' 0 means no remote command is pending.
            ''' </summary>
            Public RemoteControl As Integer     '遥控命令,从1开始
            Public RData As Integer
            Public times As Integer             '监控读取次数
        End Structure
        Public Structure _Cmd
            Public JZFFFFEnable As Boolean      '写校准时也写入&HFFFF
        End Structure
        Public ComCmd As _ComCmd
        Public Cmd As _Cmd
#End Region

#Region "全局变量"
        ''' <summary>
        ''' The whole program shares one port. A cycle copies _BaudRate to it before its exchange,
        ''' as the tests show.
        ''' </summary>
        Public COM As New SerialPort
        Public _BaudRate As Integer = 9600
        Public _Parity As Parity = Parity.None
        Public _StopBits As StopBits = StopBits.One
        ''' <summary>
        ''' WorkNum is the cycle's state: 0 drops the pending request, and 2 follows a real-time
        ''' read.
        ''' </summary>
        Public WorkNum As Integer
        Public ModAddr As Integer = 1
        Public WriteModaddr As Integer
        Public OperatePower As Integer
        Public TestConnect As Boolean
        Public Com_Err As Boolean
        Public Com_Refresh As Boolean
        Public USB_Com As Boolean
        Public ReadValueFlag As Boolean
        Public JZCSFlag As Boolean
        ''' <summary>
        ''' 1 turns the coil on, 0 turns it off, and -1 writes RemoteContorlValue to a register.
        ''' After 0 the flag falls back to 1.
        ''' </summary>
        Public RemoteContorlFlag As Integer = 1
        Public RemoteContorlValue As Integer
        '0:控制器名称 1:语言(1为英文)
        Public InitValue(1) As String
        Public ContrConfigName As String
        Public ContrMonitorName As String
        Public ContrMonitorSofVersion As String
        Public ContrMonitorHardVersion As String
        Public ContrMonitorSofVersionDate As String
        Public ContrMonitorHardVersionDate As String
#End Region

#Region "窗口部件"
        Public MainForm As Form
        ''' <summary>
        ''' These toolbar items are shared so that common code can show progress, a cancel button
        ''' and the configuration name. Each window adds them to its own toolbar.
        ''' </summary>
        Public ToolStripLabel4 As New ToolStripLabel With {.Visible = False}
        Public ToolStripTextBox4 As New ToolStripTextBox With {.Visible = False, .ReadOnly = True, .Width = 150}
        Public ToolStripProgressBar1 As New ToolStripProgressBar With {.Visible = False}
        Public WithEvents ToolStripButtonExit As New ToolStripButton("取消") With {.Visible = False}

        Private Sub ToolStripButtonExit_Click(sender As Object, e As EventArgs) Handles ToolStripButtonExit.Click
            ' Cancel sets the cycle back to state 0, which drops the running request.
            WorkNum = 0
        End Sub

        Public Sub debugPrint(Text As String, Optional WithTime As Boolean = True)
            Console.WriteLine(IIf(WithTime, Now.ToString("HH:mm:ss.fff "), "") & Text)
        End Sub

        '-1 隐藏进度条
        Public Sub ProgressBarShow(v As Integer)
            ToolStripProgressBar1.Visible = v >= 0
            ' The bar is visible for any v from 0 up; values above 100 are shown as 100, and -1
            ' hides the bar.
            If v >= 0 Then ToolStripProgressBar1.Value = Math.Min(v, 100)
        End Sub

        Public Sub ExitButtonShow(b As Boolean)
            ToolStripButtonExit.Visible = b
        End Sub

        Public Sub MsgboxShow(Text As String)
            debugPrint(Text)
            ' Without a visible window, as in the tests, the text goes only to the console and
            ' nothing blocks.
            If MainForm IsNot Nothing AndAlso MainForm.Visible Then MessageBox.Show(MainForm, Text)
        End Sub

        Public Sub SetTittleName(Name As String)
            If MainForm IsNot Nothing Then MainForm.Text = Name
        End Sub

        Public Function getContrType(Code As Integer) As String
            Select Case Code
                Case 553 : Return "HAT553"
                Case 552 : Return "HAT552"
                Case 530 : Return "HAT530P"
                ' Unknown codes come back as their digits.
                Case Else : Return Code.ToString
            End Select
        End Function
#End Region
    End Module
End Namespace
