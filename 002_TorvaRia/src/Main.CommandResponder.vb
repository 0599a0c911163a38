' Turns the pending NextCommand into bytes on SerialPort1 and then chooses the command for the
' following call. RespondToStatusRequest matches the command code and writes the code byte. It
' then writes any argument bytes most significant first, one byte per Write with Sleep pauses
' between them, and resets NextCommand to the idle code &H1. Next it forces code &H5 while Version
' is empty or UpdateModelOrVersion is set; otherwise it pulls the head of the CommandSequence
' queue into NextCommand. NextCommand, CommandSequence, Version and UpdateModelOrVersion are Main
' members, and each call takes at most one queued entry.
Imports System.IO.Ports

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends one frame per call: the code byte plus that code's argument bytes. Every matched
    ''' branch sets the code to &amp;H1 before writing, so unless the tail of the method loads
    ''' something else, the next call sends the single byte 0x01 through the final Else branch.
    ''' </summary>
    Private Sub RespondToStatusRequest()
        ' Holds the 16-bit word sent for &H5B; a negative count is stored as 65536 minus its
        ' magnitude, which is its two's-complement form.
        Dim velValue As UInt16
        Dim velValue2 As Short
        ' Carries the raw code for the fallback branch; CUShort and then CByte need the code to
        ' lie in 0 to 255, or the conversion throws OverflowException.
        Dim written As UInt16
        Dim i As Integer

        ' No inline arguments are written here; after the code byte, the rest of the reply comes
        ' from SendFirmwareFaster.
        If NextCommand.CommandCode = &H20 Then ' Time? only returns 0
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&H20}, 0, 1)
            ' 5x 16-bit args
            SendFirmwareFaster()
            ' then version string

        ElseIf NextCommand.CommandCode = &H5A Then 'Occured once during turn on
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&H5A}, 0, 1)
            ' This branch and &H5B pause with Sleep(4) between bytes; the argument goes out high
            ' byte then low byte, e.g. &H1234 as 0x12, 0x34.
            Sleep(4)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(4)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &H5B Then
            ' MOVE TO RELATIVE POSITION IN PULSE
            ' DRIVE MOTOR AT GIVEN # PULSES 
            ' LIMITS?? NO LIMITS ON HOW MANY PULSES
            NextCommand.CommandCode = &H1
            ' Counts of magnitude 120 or more are divided by 120 before sending; smaller ones go
            ' out unscaled. The / operator yields a Double, and storing it in a UInt16 rounds ties
            ' to even: 300 gives 2.5, sent as 2; 180 gives 1.5, sent as 2.
            If Math.Abs(NextCommand.CommandArgs(0)) >= 120 Then
                If NextCommand.CommandArgs(0) < 0 Then
                    ' Encodes a negative quotient as two's complement: -240 gives 65536 - 2 =
                    ' 65534, sent as 0xFF, 0xFE.
                    velValue = 65536 - Math.Abs(NextCommand.CommandArgs(0)) / 120
                    velValue2 = NextCommand.CommandArgs(0) / 120
                Else
                    velValue = NextCommand.CommandArgs(0) / 120
                    velValue2 = velValue
                End If
            Else
                If NextCommand.CommandArgs(0) < 0 Then
                    ' Same encoding without scaling: -5 becomes 65531, sent as 0xFF, 0xFB.
                    velValue = 65536 - Math.Abs(NextCommand.CommandArgs(0))
                    velValue2 = NextCommand.CommandArgs(0)
                Else
                    velValue = NextCommand.CommandArgs(0)
                    velValue2 = velValue
                End If
            End If

            SerialPort1.Write(New Byte() {&H5B}, 0, 1)
            ' Spins until the port's output buffer is empty, so the Sleep that follows starts
            ' after the byte has left the buffer rather than while it is still queued.
            While SerialPort1.BytesToWrite > 0
            End While
            Sleep(4)
            SerialPort1.Write(New Byte() {CByte(velValue >> 8)}, 0, 1)
            While SerialPort1.BytesToWrite > 0
            End While
            Sleep(4)
            SerialPort1.Write(New Byte() {CByte(velValue And &HFF)}, 0, 1)

        ElseIf NextCommand.CommandCode = &H6A Then
            ' Set Absolute Move Velocity cmd
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&H6A}, 0, 1)
            Sleep(1)
            ' Sends the 32-bit argument most significant byte first; masking each shift with &HFF
            ' keeps every byte in range, e.g. &H00012345 goes out as 0x00, 0x01, 0x23, 0x45.
            SerialPort1.Write(New Byte() {CByte((NextCommand.CommandArgs(0) >> 24) And &HFF)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte((NextCommand.CommandArgs(0) >> 16) And &HFF)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte((NextCommand.CommandArgs(0) >> 8) And &HFF)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte((NextCommand.CommandArgs(0)) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &H6B Then
            'MOTOR 1 VELOCITY AND CURRENT LIMIT
            ' CONTROLS ABSOLUTE MOVE VELOCITY
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&H6B}, 0, 1)
            Sleep(1)
            ' Two-byte form used by most branches below: high byte then low byte. The high byte is
            ' not masked, so CByte throws unless the argument lies between 0 and 65535; a negative
            ' argument shifts to a negative number.
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &H6C Then
            'MOTOR 2 VELOCITY AND CURRENT LIMIT
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&H6C}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &H6D Then
            'MOTOR 3 VELOCITY AND CURRENT LIMIT
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&H6D}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &H71 Then
            ' Move ALL motors Relative motion in pulses
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&H71}, 0, 1)
            ' Adds &H8000 to each of the three arguments in place so signed counts map onto 0 to
            ' 65535: -100 becomes 32668 (0x7F9C) and 0 becomes 0x8000. The arguments stay offset
            ' in NextCommand afterwards.
            NextCommand.CommandArgs(0) += &H8000
            NextCommand.CommandArgs(1) += &H8000
            NextCommand.CommandArgs(2) += &H8000
            Sleep(1)
            ' The three words follow in argument order, each high byte first, giving six bytes
            ' after the code.
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(1) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(1) And &HFF)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(2) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(2) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &H73 Then
            ' Move ALL motors Absolute motion in pulses
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&H73}, 0, 1)
            Sleep(1)
            ' Only the low byte of the first argument is sent, so this frame is two bytes long.
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &H90 Then
            'MOTOR ONE RELATIVE ROTATION PHI IN PULSES
            NextCommand.CommandCode = &H1
            ' This branch and each one through &HB4 send the same three-byte frame: code, then the
            ' first argument as high byte and low byte, with no scaling or offset.
            SerialPort1.Write(New Byte() {&H90}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &H91 Then
            'MOTOR TWO RELATIVE ROTATION IN PULSES
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&H91}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &H92 Then
            'MOTOR THREE RELATIVE ROTATION IN PULSES
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&H92}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HB0 Then
            'MOTOR ONE ABSOLUTE POSITION PHI IN PULSES
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HB0}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HB1 Then
            'MOTOR TWO ABSOLUTE
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HB1}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HB2 Then
            'MOTOR THREE ABSOULUTE
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HB2}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HB3 Then
            'ALL MOTORS TO POSITION SPECIFIED
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HB3}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HB4 Then
            'ALL MOTORS RELATIVE POSITION BY PULSES
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HB4}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HB7 Then
            'ALL MOTORS ABSOLUTE POSITION AND VELOCITY
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HB7}, 0, 1)
            Sleep(1)
            ' Two arguments follow, first then second, each as high and low byte, for five bytes
            ' in all.
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(1) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(1) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HB8 Then 'Motor One, MULT VELOCITY
            NextCommand.CommandCode = &H1
            ' Squares the first argument in place before sending, e.g. 100 becomes 10000 and goes
            ' out as 0x27, 0x10. A magnitude of at most 255 keeps the square below 65536; 256
            ' squares to 65536, whose high part 256 makes CByte throw.
            NextCommand.CommandArgs(0) *= NextCommand.CommandArgs(0)
            SerialPort1.Write(New Byte() {&HB8}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HB9 Then
            NextCommand.CommandCode = &H1
            NextCommand.CommandArgs(0) *= NextCommand.CommandArgs(0)
            SerialPort1.Write(New Byte() {&HB9}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HBD Then 'Motor Two mult
            NextCommand.CommandCode = &H1
            ' Same squaring and three-byte frame as &HB8 and &HB9, with this branch's code byte.
            NextCommand.CommandArgs(0) *= NextCommand.CommandArgs(0)
            SerialPort1.Write(New Byte() {&HBD}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HBE Then
            NextCommand.CommandCode = &H1
            NextCommand.CommandArgs(0) *= NextCommand.CommandArgs(0)
            SerialPort1.Write(New Byte() {&HBE}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HC4 Then 'Motor Two VELOCITY
            NextCommand.CommandCode = &H1
            ' &HC4 through &HD2 apply no scaling or offset: code, then the first argument as two
            ' bytes.
            SerialPort1.Write(New Byte() {&HC4}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HC5 Then
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HC5}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HC6 Then
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HC6}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HC7 Then
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HC7}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HC8 Then 'MOTOR ONE VELOCITY
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HC8}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HC9 Then
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HC9}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        ElseIf NextCommand.CommandCode = &HD2 Then
            NextCommand.CommandCode = &H1
            SerialPort1.Write(New Byte() {&HD2}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) >> 8)}, 0, 1)
            Sleep(1)
            SerialPort1.Write(New Byte() {CByte(NextCommand.CommandArgs(0) And &HFF)}, 0, 1)
        Else
            ' Any code not matched above, including the idle &H1 and the &H5 loaded further down,
            ' is sent as that single byte with no arguments.
            written = CUShort(NextCommand.CommandCode)
            ' Debug.WriteLine runs only in builds with DEBUG defined, so release builds send
            ' without logging.
            Debug.WriteLine("<< " & written.ToString)
            ' Send arbitrary data basically
            SerialPort1.Write(New Byte() {CByte(written)}, 0, 1)
            ' Unlike the other branches, the reset happens after the write, but it leaves the same
            ' idle code.
            NextCommand.CommandCode = &H1
        End If

        ' adds default firmware version (no machine) when machine version not communicated yet
        If (Version = "" Or UpdateModelOrVersion = True) Then
            ' Because this sets a code other than &H1, the queue check below is skipped on this
            ' call and the queued head waits until a later call. Clearing the flag means a set
            ' flag forces &H5 only once, while an empty Version forces it on every call until
            ' Version is filled in.
            NextCommand.CommandCode = &H5        ' 0x05
            UpdateModelOrVersion = False
        End If

        ' And between a Boolean and the numeric code converts True to -1, so the result is nonzero
        ' exactly when NextCommand is idle and the queue head's code is nonzero; a zero code marks
        ' an empty queue.
        If ((NextCommand.CommandCode = &H1) And CommandSequence(0).CommandCode) Then
            ' Only the code and the first three arguments move into NextCommand; any further
            ' argument slots keep their earlier values.
            NextCommand.CommandCode = CommandSequence(0).CommandCode
            NextCommand.CommandArgs(0) = CommandSequence(0).CommandArgs(0)
            NextCommand.CommandArgs(1) = CommandSequence(0).CommandArgs(1)
            NextCommand.CommandArgs(2) = CommandSequence(0).CommandArgs(2)
            ' Shifts entries 1 to 20 down one slot, so CommandSequence needs at least 21 elements.
            ' CommandCode and the first three arguments move with each entry.
            For i = 0 To 19
                CommandSequence(i).CommandCode = CommandSequence(i + 1).CommandCode
                CommandSequence(i).CommandArgs(0) = CommandSequence(i + 1).CommandArgs(0)
                CommandSequence(i).CommandArgs(1) = CommandSequence(i + 1).CommandArgs(1)
                CommandSequence(i).CommandArgs(2) = CommandSequence(i + 1).CommandArgs(2)
            Next i
            ' Clears the last slot so the shifted queue ends with an empty entry; that slot's
            ' arguments keep their old values.
            CommandSequence(20).CommandCode = 0
        End If

    End Sub
End Class
