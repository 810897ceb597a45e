' Device stand-in: an ATtiny45 (or, with the argument attiny85, an ATtiny85) behind an Arduino
' as ISP. It speaks the STK500 version 1 protocol on its standard input and output, for socat to
' serve on a pseudo-terminal, keeps the chip's flash and fuses in memory, and reports them on
' standard error each time the programmer leaves programming mode.
Module Device
    Dim input As Stream = Console.OpenStandardInput()
    Dim output As Stream = Console.OpenStandardOutput()

    Function GetByte() As Integer
        Dim b As Integer = input.ReadByte()
        If b < 0 Then End
        Return b
    End Function

    ' Every command ends with Sync_CRC_EOP (0x20); the answer is STK_INSYNC, the data, STK_OK.
    Sub Reply(ParamArray data() As Byte)
        If GetByte() <> &H20 Then
            output.WriteByte(&H15)
        Else
            output.WriteByte(&H14)
            output.Write(data, 0, data.Length)
            output.WriteByte(&H10)
        End If
        output.Flush()
    End Sub

    Sub Main(args() As String)
        Dim t85 As Boolean = args.Length > 0 AndAlso args(0) = "attiny85"
        Dim signature() As Byte = If(t85, New Byte() {&H1E, &H93, &HB}, New Byte() {&H1E, &H92, &H6})
        Dim flash(If(t85, 8192, 4096) - 1) As Byte
        Dim lfuse As Byte = &H62, hfuse As Byte = &HDF, efuse As Byte = &HFF
        Dim address, size As Integer
        For i = 0 To flash.Length - 1 : flash(i) = &HFF : Next
        Do
            Select Case GetByte()
                Case &H41 ' Cmnd_STK_GET_PARAMETER: hardware version 2, firmware 1.18
                    Select Case GetByte()
                        Case &H80 : Reply(2)
                        Case &H81 : Reply(1)
                        Case &H82 : Reply(18)
                        Case Else : Reply(0)
                    End Select
                Case &H42 ' Cmnd_STK_SET_DEVICE: 20 parameter bytes
                    For i = 1 To 20 : GetByte() : Next
                    Reply()
                Case &H45 ' Cmnd_STK_SET_DEVICE_EXT: a count, then count - 1 bytes
                    For i = 2 To GetByte() : GetByte() : Next
                    Reply()
                Case &H51 ' Cmnd_STK_LEAVE_PROGMODE
                    For a = 0 To flash.Length - 1 Step 16
                        If flash.Skip(a).Take(16).Any(Function(b) b <> &HFF) Then
                            Console.Error.WriteLine("flash {0:X4} {1}", a, BitConverter.ToString(flash, a, 16).Replace("-", ""))
                        End If
                    Next
                    Console.Error.WriteLine("lfuse {0:x2} hfuse {1:x2} efuse {2:x2}", lfuse, hfuse, efuse)
                    Reply()
                Case &H55 ' Cmnd_STK_LOAD_ADDRESS: a word address, low byte first
                    address = GetByte()
                    address = (address Or GetByte() << 8) * 2
                    Reply()
                Case &H56 ' Cmnd_STK_UNIVERSAL: one serial programming instruction
                    Dim b() As Integer = {GetByte(), GetByte(), GetByte(), GetByte()}
                    Dim result As Byte = 0
                    Select Case b(0) << 8 Or b(1)
                        Case &H3000 : result = signature(b(2) And 3)
                        Case &HAC80 : For i = 0 To flash.Length - 1 : flash(i) = &HFF : Next
                        Case &HACA0 : lfuse = b(3)
                        Case &HACA8 : hfuse = b(3)
                        Case &HACA4 : efuse = b(3) Or &HFE ' only SELFPRGEN exists
                        Case &H5000 : result = lfuse
                        Case &H5808 : result = hfuse
                        Case &H5008 : result = efuse
                        Case &H5800 : result = &HFF
                    End Select
                    Reply(result)
                Case &H64 ' Cmnd_STK_PROG_PAGE: size, memory type 'F', data
                    size = GetByte() << 8 Or GetByte()
                    GetByte()
                    For i = 0 To size - 1 : flash(address + i) = GetByte() : Next
                    Reply()
                Case &H74 ' Cmnd_STK_READ_PAGE: size, memory type 'F'
                    size = GetByte() << 8 Or GetByte()
                    GetByte()
                    Reply(flash.Skip(address).Take(size).ToArray())
                Case &H75 ' Cmnd_STK_READ_SIGN
                    Reply(signature)
                Case Else ' Cmnd_STK_GET_SYNC, Cmnd_STK_ENTER_PROGMODE
                    Reply()
            End Select
        Loop
    End Sub
End Module
