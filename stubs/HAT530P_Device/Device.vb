'Stand-in for the HAT530P controller (there is no controller here): a Modbus RTU slave on standard
'input and output. Usage: HAT530P_Device.exe REGS, REGS being a file of address=value lines.
'Functions 3, 5 and 6 at its own address (1 at start, register 3400 changes it), silent on address 0,
'exception 1 for other functions, nothing for a bad CRC; each write is told on standard error.
Module Device
    Dim Registers(65535) As UShort
    Dim Coils(65535) As Boolean
    Dim OwnAddr As Integer = 1
    Dim Output As IO.Stream = Console.OpenStandardOutput()

    Function CRC16(Frame() As Byte, Length As Integer) As Integer
        Dim Crc As Integer = &HFFFF
        For i As Integer = 0 To Length - 1
            Crc = Crc Xor Frame(i)
            For b As Integer = 0 To 7
                Crc = If((Crc And 1) = 1, (Crc >> 1) Xor &HA001, Crc >> 1)
            Next
        Next
        Return Crc
    End Function

    Sub Answer(ParamArray Reply() As Byte)
        Dim Frame(Reply.Length + 1) As Byte
        Reply.CopyTo(Frame, 0)
        Dim Crc As Integer = CRC16(Reply, Reply.Length)
        Frame(Reply.Length) = Crc And &HFF : Frame(Reply.Length + 1) = Crc >> 8
        Output.Write(Frame, 0, Frame.Length)
        Output.Flush()
    End Sub

    Sub Serve(Request() As Byte)
        Dim Addr As Integer = Request(0), Fun As Integer = Request(1)
        Dim Start As Integer = Request(2) * 256 + Request(3), Value As Integer = Request(4) * 256 + Request(5)
        If Addr <> OwnAddr And Addr <> 0 Then Return
        Dim Reply As Boolean = Addr <> 0
        Select Case Fun
            Case 3
                If Not Reply Then Return
                If Value < 1 Or Value > 125 Or Start + Value > 65536 Then Answer(Addr, Fun Or &H80, 3) : Return
                Dim Data(2 + Value * 2) As Byte
                Data(0) = Addr : Data(1) = Fun : Data(2) = Value * 2
                For i As Integer = 0 To Value - 1
                    Data(3 + i * 2) = Registers(Start + i) >> 8
                    Data(4 + i * 2) = Registers(Start + i) And &HFF
                Next
                Answer(Data)
            Case 5
                If Value <> &HFF00 And Value <> 0 Then
                    If Reply Then Answer(Addr, Fun Or &H80, 3)
                    Return
                End If
                Coils(Start) = Value = &HFF00
                Console.Error.WriteLine("coil " & Start & " = " & If(Coils(Start), "on", "off"))
                If Reply Then Answer(Request.Take(6).ToArray)
            Case 6
                Registers(Start) = Value
                Console.Error.WriteLine("register " & Start & " = " & Value)
                If Reply Then Answer(Request.Take(6).ToArray)
                If Start = 3400 Then OwnAddr = Value
            Case Else
                If Reply Then Answer(Addr, Fun Or &H80, 1)
        End Select
    End Sub

    Sub Main(args As String())
        For Each Line As String In IO.File.ReadAllLines(args(0))
            Dim Parts() As String = Line.Split("="c)
            If Parts.Length = 2 AndAlso Not Line.StartsWith("#") Then Registers(CInt(Parts(0))) = CUShort(Parts(1))
        Next
        Dim Input As IO.Stream = Console.OpenStandardInput()
        Dim Buffer As New List(Of Byte), Chunk(255) As Byte
        Do
            Dim Count As Integer = Input.Read(Chunk, 0, Chunk.Length)
            If Count <= 0 Then Exit Do
            Buffer.AddRange(Chunk.Take(Count))
            ' Requests are cut as any 8 bytes with a good CRC, sliding one byte on a bad CRC,
            ' unlike Modbus RTU, which separates frames by a 3.5-character silence.
            Do While Buffer.Count >= 8
                Dim Request() As Byte = Buffer.Take(8).ToArray
                If CRC16(Request, 8) = 0 Then
                    Serve(Request) : Buffer.RemoveRange(0, 8)
                Else
                    Buffer.RemoveAt(0) '校验错,丢一个字节再找帧头
                End If
            Loop
        Loop
    End Sub
End Module
