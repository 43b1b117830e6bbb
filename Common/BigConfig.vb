Imports NorleNix.Common

'一组连续的配置寄存器: ConfigValue 为界面显示和修改的值, ModValue 为上次从模块读到的值
Public Class BigConfig
    Public ConfigValue() As UShort
    Public ModValue() As UShort
    Public Addr As Integer
    Public Count As Integer
    Public Name As String     '与 Mod_Enum 中该组枚举同名

    Public Sub New(Defaults() As UShort, Addr As Integer, Count As Integer, Name As String)
        ' ConfigValue is a copy of Defaults. ModValue starts as zeros, so before any read,
        ' WriteConfig counts every nonzero value as changed.
        ConfigValue = Defaults.Clone
        ReDim ModValue(Count - 1)
        Me.Addr = Addr : Me.Count = Count : Me.Name = Name
    End Sub

    Public Function ReadModValue() As Boolean
        If Not ReadWriteData(ModAddr, &H3, Addr, Count) Then Return False
        Array.Copy(InData, ModValue, Count)
        Return True
    End Function

    Public Function ReadConfig() As Boolean
        If Not ReadModValue() Then Return False
        Array.Copy(ModValue, ConfigValue, Count)
        Return True
    End Function

    '只写与模块值不同的字,进度从 Start 到 Start + Span
    Public Function WriteConfig(Start As Integer, Span As Integer) As Boolean
        For i As Integer = 0 To Count - 1
            If ConfigValue(i) <> ModValue(i) Then
                ' The first failed write returns False. Words already written have their ModValue
                ' updated, so a repeated write sends only the rest.
                If Not ReadWriteData(ModAddr, &H6, Addr + i, ConfigValue(i)) Then Return False
                ModValue(i) = ConfigValue(i)
            End If
            ' The progress value is Start plus Span times the words done, divided by Count; for
            ' example, Start 50, Span 50, Count 12 and i = 5 give 50 + 300 \ 12 = 75.
            ProgressBarShow(Start + Span * (i + 1) \ Count)
        Next
        Return True
    End Function
End Class
