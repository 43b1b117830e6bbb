Imports NorleNix.Common

'HAT530P 主窗口: 工具栏发出通讯命令,树形目录选页,表格显示和修改数值
Public Class ParaSet_530P
    Inherits Form

    '通讯周期提示的信息
    Public Enum info_Text
        密码错误或无权操作
        读取配置完成
        写入数据失败
        只能通过USB连接后写入
        提示
        模块配置写入完成
    End Enum

    Private ToolStrip1 As New ToolStrip
    Private WithEvents TreeView1 As New TreeView With {.Dock = DockStyle.Left, .Width = 180, .HideSelection = False}
    Private WithEvents DataGridView1 As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False,
        .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    ''' <summary>
    ''' The 100 ms timer drives every serial exchange. Toolbar and tree handlers only set request
    ''' fields, and the next Main_BigCycle serves them.
    ''' </summary>
    Private WithEvents Timer1 As New Timer With {.Interval = 100}

    Public Shared Sub Main(args As String())
        InitValue = IO.File.ReadAllLines(IO.Path.Combine(Application.StartupPath, "InitValue.txt"))
        SetInitvalue()
        COM.PortName = If(args.Length > 0, args(0), "COM1")
        ' A port that fails to open is only reported. The window still starts, and later exchanges
        ' fail and set Com_Err.
        Try
            COM.Open()
        Catch ex As Exception
            debugPrint(ex.Message)
            MessageBox.Show(ex.Message, COM.PortName)
        End Try
        ReadMoudleInfo()
        ComCmd.RMonitorConfig = True
        Application.Run(New ParaSet_530P)
    End Sub

    Public Sub New()
        Text = InitValue(0)
        ClientSize = New Size(900, 560)
        ' &HFFFF marks a calibration entry as empty: the grid shows it blank, and a calibration
        ' write skips it unless Cmd.JZFFFFEnable is set.
        For i As Integer = 0 To UBound(JZDataBuf)
            JZDataBuf(i) = &HFFFF
        Next
        ToolStrip1.Items.Add("读取配置", Nothing, Sub() ComCmd.RConfig = True)
        ToolStrip1.Items.Add("写入配置", Nothing, Sub() ComCmd.WConfig = True)
        ToolStrip1.Items.Add("写入图片…", Nothing, AddressOf WritePicture_Click)
        ToolStrip1.Items.Add(New ToolStripButton("USB连接", Nothing, Sub(sender, e) USB_Com = DirectCast(sender, ToolStripButton).Checked) With {.CheckOnClick = True})
        ToolStrip1.Items.Add("写入校准", Nothing, Sub() ComCmd.WriteJZData = Addr_Adjust)
        ToolStrip1.Items.Add("写模块地址", Nothing, AddressOf WriteModaddr_Click)
        Dim RemoteMenu As New ToolStripDropDownButton("遥控")
        For Each Item As Fun_05 In [Enum].GetValues(GetType(Fun_05))
            ' RemoteControl counts from 1 so that 0 can mean no request. Number is declared inside
            ' the loop, so each item's lambda keeps its own value; for example, the member with
            ' value 7 sends 8.
            Dim Number As Integer = Item + 1
            If Not Item.ToString.StartsWith("保留") Then RemoteMenu.DropDownItems.Add(Item.ToString, Nothing, Sub() ComCmd.RemoteControl = Number)
        Next
        ToolStrip1.Items.AddRange(New ToolStripItem() {RemoteMenu, ToolStripProgressBar1, ToolStripButtonExit, ToolStripLabel4, ToolStripTextBox4})
        DataGridView1.Columns.Add("名称", "名称")
        DataGridView1.Columns.Add("值", "值")
        DataGridView1.Columns.Add("模块值", "模块值")
        DataGridView1.Columns(0).ReadOnly = True
        DataGridView1.Columns(2).ReadOnly = True
        ' Docking follows reverse z-order, so the ToolStrip added last docks first at the top,
        ' then the TreeView at the left, and the grid, added first, fills what remains.
        Controls.AddRange(New Control() {DataGridView1, TreeView1, ToolStrip1})
        AddHandler Ev_ChangeTreeview, AddressOf BuildTree
        MainForm = Me
        BuildTree()
        Timer1.Start()
    End Sub

    Private Sub BuildTree()
        TreeView1.Nodes.Clear()
        Dim Root As TreeNode = TreeView1.Nodes.Add(If(String.IsNullOrEmpty(ContrConfigName), InitValue(0), ContrConfigName))
        Root.Nodes.Add("实时数据")
        Root.Nodes.Add("模块信息")
        For Each Config As BigConfig In {BigConfig_Timers, BigConfig_System, BigConfig_Module}
            ' Only the three group nodes carry a BigConfig tag. PageRows and CellEndEdit tell the
            ' other pages apart by their text.
            Root.Nodes.Add(Config.Name).Tag = Config
        Next
        Root.Nodes.Add("校准")
        Root.Expand()
        TreeView1.SelectedNode = Root.Nodes(0)
    End Sub

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Calibration data stays requested as long as the calibration page is selected, and the
        ' request stops when another node is chosen.
        ComCmd.ReadJZData = e.Node.Text = "校准"
        If e.Node.Text = "模块信息" Then ReadMoudleInfo()
        DataGridView1.Rows.Clear()
        LoadGrid()
    End Sub

    '当前页的行: 名称, 值, 模块值
    Private Function PageRows() As Object()()
        Dim Node As TreeNode = TreeView1.SelectedNode
        If Node Is Nothing OrElse Node.Parent Is Nothing Then Return {}
        Dim Config As BigConfig = TryCast(Node.Tag, BigConfig)
        If Config IsNot Nothing Then
            ' The group's Name must match a nested enum in Mod_Enum_530P whose values are word
            ' offsets, because each row i from 0 to Count-1 takes the member with value i as its
            ' name.
            Dim Names As Type = GetType(Mod_Enum_530P).GetNestedType(Config.Name)
            Return Enumerable.Range(0, Config.Count).Select(Function(i) New Object() {[Enum].GetName(Names, i), Config.ConfigValue(i), Config.ModValue(i)}).ToArray
        End If
        Select Case Node.Text
            Case "实时数据"
                Return Enumerable.Range(0, Monitor.总数).Select(Function(i) New Object() {CType(i, Monitor).ToString, RealTimeData(i), ""}).ToArray
            Case "模块信息"
                Dim Values() As String = {ContrMonitorName, ContrMonitorSofVersion, ContrMonitorSofVersionDate, ContrMonitorHardVersion, ContrMonitorHardVersionDate}
                Return {"控制器型号", "软件版本", "软件日期", "硬件版本", "硬件日期"}.Select(Function(Name, i) New Object() {Name, Values(i), ""}).ToArray
            Case Else '校准
                Return Enumerable.Range(0, Adjust.总数).Select(Function(i) New Object() {CType(i, Adjust).ToString, If(JZDataBuf(i) = &HFFFF, "", JZDataBuf(i).ToString), JZSJData(i)}).ToArray
        End Select
    End Function

    Public Sub LoadGrid()
        If DataGridView1.IsCurrentCellInEditMode Then Exit Sub
        Dim Rows()() As Object = PageRows()
        ' With an unchanged row count the cells are updated in place, which keeps the current cell
        ' during the 100 ms refreshes. A different count rebuilds the rows.
        If DataGridView1.Rows.Count <> Rows.Length Then
            DataGridView1.Rows.Clear()
            For Each Row As Object() In Rows
                DataGridView1.Rows.Add(Row)
            Next
        Else
            For i As Integer = 0 To Rows.Length - 1
                For j As Integer = 0 To 2
                    DataGridView1.Rows(i).Cells(j).Value = Rows(i)(j)
                Next
            Next
        End If
        Dim Page As String = TreeView1.SelectedNode?.Text
        DataGridView1.Columns(1).ReadOnly = Page = "实时数据" Or Page = "模块信息"
    End Sub

    Private Sub DataGridView1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        Dim Cell As String = Convert.ToString(DataGridView1.Rows(e.RowIndex).Cells(1).Value).Trim
        Dim Value As UShort
        Dim Config As BigConfig = TryCast(TreeView1.SelectedNode.Tag, BigConfig)
        If Config IsNot Nothing Then
            ' On a group page, input outside 0 to 65535 is ignored; for example, "70000" fails
            ' TryParse and LoadGrid shows the old value again. A valid value goes out with the
            ' next configuration write, which sends only words that differ from ModValue.
            If UShort.TryParse(Cell, Value) Then Config.ConfigValue(e.RowIndex) = Value
        ElseIf Cell = "" Then
            ' On the calibration page an emptied cell goes back to &HFFFF, so the next calibration
            ' write skips it.
            JZDataBuf(e.RowIndex) = &HFFFF
        ElseIf UShort.TryParse(Cell, Value) Then
            JZDataBuf(e.RowIndex) = Value
        End If
        LoadGrid()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Stopping the timer keeps a new tick from starting another cycle before this one returns,
        ' even if the cycle pumps messages.
        Timer1.Stop()
        Main_BigCycle()
        ' Com_Refresh and JZCSFlag are cleared once the grid reloads, so each report from the
        ' cycle causes exactly one reload.
        If Com_Refresh Or JZCSFlag Or WorkNum = 2 Then '状态 2 刚读完实时数据
            LoadGrid()
            Com_Refresh = False : JZCSFlag = False
        End If
        Timer1.Start()
    End Sub

    Private Sub WritePicture_Click(sender As Object, e As EventArgs)
        Using Dialog As New OpenFileDialog
            If Dialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            PictureFile = Dialog.FileName
        End Using
        ' A picture write rides on a configuration write, so both flags are set. The cycle clears
        ' WritePicture once the picture has been written.
        ComCmd.WritePicture = True
        ComCmd.WConfig = True
    End Sub

    Private Sub WriteModaddr_Click(sender As Object, e As EventArgs)
        Dim Addr As Integer
        ' 0 is the broadcast address, so only 1 to 247 are accepted. The box starts with the
        ' current address, and a non-number or out-of-range entry cancels.
        If Not Integer.TryParse(InputBox("模块地址(1-247)", "写模块地址", ModAddr), Addr) OrElse Addr < 1 Or Addr > 247 Then Exit Sub
        ' Powers 0 and 2 first ask for the password. A correct one sets OperatePower to 1, so the
        ' check below passes.
        If OperatePower = 0 Or OperatePower = 2 Then InPWAlert.ShowDialog()
        If (OperatePower = 1) Or (OperatePower = 3) Or (OperatePower = 4) Or (OperatePower = 5) Then
            WriteModaddr = Addr : ModAddr = Addr
        Else
            MsgboxShow(Info(info_Text.密码错误或无权操作))
        End If
    End Sub

    Private Sub ParaSet_530P_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Stop()
        COM.Close()
    End Sub
End Class

'通讯周期调用的函数
Module Fun_530P
    Public PictureFile As String       '写入图片选择的文件

    ''' <summary>
    ''' Info indexes the English texts by info_Text value, so they must stay in the enum's order.
    ''' </summary>
    Private ReadOnly English() As String = {"Wrong password or no permission", "Configuration read", "Writing data failed",
        "Can only be written over a USB connection", "Notice", "Module configuration written"}

    'InitValue(1) = 1 时为英文
    Public Function Info(Text As ParaSet_530P.info_Text) As String
        Return If(InitValue(1) = "1", English(Text), Text.ToString)
    End Function

    Public Sub FromRefresh()
        Dim Window As ParaSet_530P = TryCast(MainForm, ParaSet_530P)
        If Window IsNot Nothing Then Window.LoadGrid()
    End Sub

    Public Sub Config_string_Conversion_B()
        ' The model code in the real-time data becomes the configuration name; for example, 530
        ' gives "HAT530P" and an unknown 531 stays "531". BuildTree shows this name at the root.
        Config_string.控制器描述1 = getContrType(RealTimeData(Monitor.控制器型号))
        ContrConfigName = Config_string.控制器描述1
    End Sub

    '图片文件每两个字节一个寄存器,高字节在前,从 Addr_Picture 起用 06 功能写入
    Public Function WritePicture() As Boolean
        Dim Data() As Byte = IO.File.ReadAllBytes(PictureFile)
        ' The file is rounded up to whole words and padded with a zero byte: bytes 12 34 56 give
        ' two words, &H1234 = 4660 and &H5600 = 22016.
        Dim Count As Integer = (Data.Length + 1) \ 2
        ReDim Preserve Data(Count * 2 - 1)
        For i As Integer = 0 To Count - 1
            ' Each word is a separate function 6 write. The first failure stops the transfer and
            ' returns False, leaving the earlier words written; an empty file sends nothing and
            ' returns True.
            If Not ReadWriteData(ModAddr, 6, Addr_Picture + i, Data(i * 2) * 256 + Data(i * 2 + 1)) Then Return False
            ProgressBarShow(100 * (i + 1) \ Count)
        Next
        Return True
    End Function
End Module
