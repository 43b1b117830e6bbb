Imports NorleNix.Common

'用法: HAT553.Example.exe [控制器名称]  打印各组默认配置
Module Example
    Sub Main(args As String())
        InitValue(0) = If(args.Length > 0, args(0), "HAT553")
        InitValue(1) = "0"
        ' SetInitvalue has to run after both InitValue entries are set, because the groups it
        ' builds depend on the controller name.
        SetInitvalue()
        For Each Group As BigConfig In {BigConfig_2000, BigConfig_2200, BigConfig_2400, BigConfig_2600, BigConfig_3000, BigConfig_3200, BigConfig_3400}
            Console.WriteLine(Group.Name & " " & Group.Addr & ": " & String.Join(" ", Group.ConfigValue))
        Next
    End Sub
End Module
