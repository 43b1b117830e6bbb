Imports NorleNix.Common

'Modbus RTU 主站,经 COM 口收发
Module Modbus
    ''' <summary>
    ''' Computed over a whole received frame including its two CRC bytes, this gives 0, which is how
    ''' replies are checked below.
    ''' </summary>
    Public Function CRC16(Frame() As Byte, Length As Integer) As UShort
        Dim Crc As Integer = &HFFFF
        For i As Integer = 0 To Length - 1
            Crc = Crc Xor Frame(i)
            For b As Integer = 0 To 7
                Crc = If((Crc And 1) = 1, (Crc >> 1) Xor &HA001, Crc >> 1)
            Next
        Next
        Return Crc
    End Function

    '帧: Addr Fun StartAddr(hi lo) Data(hi lo) CRC(lo hi); 03 读 Data 个字到 InData, 05/06 回送原帧;
    '地址 0 为广播,不等应答。失败时再试 ReTry 次
    Public Function ReadWriteData(Addr As Integer, Fun As Integer, StartAddr As Integer, Data As Integer, Optional ReTry As Integer = 2) As Boolean
        Dim Frame() As Byte = {Addr, Fun, (StartAddr >> 8) And &HFF, StartAddr And &HFF, (Data >> 8) And &HFF, Data And &HFF, 0, 0}
        Dim Crc As UShort = CRC16(Frame, 6)
        Frame(6) = Crc And &HFF : Frame(7) = Crc >> 8
        ' A 03 reply holds the address, function, byte count, 2 bytes per word and 2 CRC bytes, so
        ' 23 words give 51 bytes. 05 and 06 replies echo the 8-byte request.
        Dim Length As Integer = If(Fun = 3, 5 + Data * 2, 8)
        For i As Integer = 0 To ReTry
            Try
                ' Bytes left over from an earlier failed try are dropped so they are not read as
                ' this reply.
                COM.DiscardInBuffer()
                COM.Write(Frame, 0, 8)
                If Addr = 0 Then Com_Err = False : Return True
                Dim Reply(Length - 1) As Byte, Count As Integer = 0
                ' A read that times out throws and counts as a failed try.
                COM.ReadTimeout = 500
                Do While Count < Length
                    Count += COM.Read(Reply, Count, Length - Count)
                    ' An exception reply is 5 bytes with the function's high bit set. Stopping
                    ' there avoids waiting for the timeout, and the checks below then reject the
                    ' reply.
                    If Count = 5 AndAlso (Reply(1) And &H80) <> 0 Then Exit Do '异常应答
                Loop
                If Count = Length AndAlso Reply(0) = Addr AndAlso Reply(1) = Fun AndAlso CRC16(Reply, Count) = 0 Then
                    If Fun <> 3 Then
                        If Reply.SequenceEqual(Frame) Then Com_Err = False : Return True
                    ElseIf Reply(2) = Data * 2 Then
                        ReDim InData(Data - 1)
                        For j As Integer = 0 To Data - 1
                            InData(j) = Reply(3 + j * 2) * 256 + Reply(4 + j * 2)
                        Next
                        Com_Err = False : Return True
                    End If
                End If
                debugPrint("通讯应答错误: " & BitConverter.ToString(Reply, 0, Count))
            Catch ex As Exception
                debugPrint("通讯失败: " & ex.Message)
            End Try
        Next
        ' Com_Err is set only after ReTry + 1 tries have all failed, which is three tries with the
        ' default.
        Com_Err = True
        Return False
    End Function
End Module
