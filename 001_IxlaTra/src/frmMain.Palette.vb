' Maps palette indices to grey-scale screen colours and manages the serial link to the connected
' device, as part of the main form. PaletteToRGB is a fixed lookup from a byte-sized index to an
' opaque Color. ConnectionManagerOLD does one step of link handling per call. While
' Connection.Connected is set, it sends a one-byte request and expects a four-byte reply, and it
' clears the connection on silence, on a bad first byte or on any exception. While disconnected,
' it watches the system's list of port names; when exactly one new port appears, it opens that
' port and looks for a repeating packet that carries a rate code. State carried between calls
' lives in SerialPort1, SafeBaseStream, PortNamesListSave and the Connection object.
Imports System.IO.Ports
Imports System.Threading
Imports System.Threading.Thread
Imports IxlaTra.HW
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------
    ' Copy current palette register to RGB color value
    '---------------------------------------------------------------------
    Function PaletteToRGB(index As Integer) As Color
        ' Indices 0 to 176 give opaque black, 177 to 238 give a grey ramp, and 239 to 255 give
        ' opaque white. There is no Case Else, so an index below 0 or above 255 leaves the return
        ' value at its default: an empty Color whose alpha and channels are all zero.
        Select Case index
            ' Every case sets alpha to 255, so any index from 0 to 255 yields a fully opaque
            ' colour; the 177 black entries make every index up to 176 render identically.
            Case 0 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 1 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 2 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 3 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 4 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 5 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 6 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 7 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 8 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 9 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 10 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 11 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 12 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 13 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 14 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 15 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 16 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 17 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 18 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 19 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 20 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 21 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 22 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 23 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 24 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 25 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 26 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 27 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 28 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 29 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 30 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 31 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 32 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 33 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 34 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 35 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 36 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 37 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 38 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 39 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 40 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 41 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 42 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 43 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 44 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 45 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 46 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 47 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 48 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 49 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 50 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 51 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 52 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 53 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 54 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 55 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 56 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 57 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 58 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 59 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 60 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 61 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 62 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 63 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 64 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 65 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 66 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 67 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 68 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 69 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 70 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 71 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 72 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 73 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 74 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 75 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 76 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 77 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 78 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 79 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 80 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 81 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 82 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 83 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 84 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 85 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 86 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 87 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 88 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 89 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 90 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 91 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 92 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 93 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 94 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 95 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 96 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 97 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 98 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 99 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 100 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 101 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 102 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 103 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 104 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 105 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 106 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 107 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 108 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 109 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 110 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 111 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 112 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 113 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 114 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 115 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 116 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 117 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 118 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 119 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 120 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 121 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 122 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 123 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 124 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 125 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 126 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 127 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 128 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 129 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 130 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 131 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 132 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 133 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 134 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 135 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 136 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 137 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 138 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 139 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 140 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 141 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 142 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 143 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 144 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 145 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 146 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 147 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 148 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 149 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 150 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 151 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 152 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 153 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 154 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 155 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 156 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 157 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 158 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 159 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 160 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 161 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 162 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 163 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 164 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 165 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 166 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 167 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 168 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 169 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 170 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 171 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 172 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 173 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 174 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 175 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            Case 176 'black
                PaletteToRGB = Color.FromArgb(255, 0, 0, 0)
            ' The grey ramp starts here. Level n is the index minus 176, and all three channels
            ' equal n × 4. Worked example: index 190 is level 190 - 176 = 14, giving 14 × 4 = 56
            ' on red, green and blue; index 177 gives 4 and index 238 gives 248.
            Case 177 'Level 1
                PaletteToRGB = Color.FromArgb(255, 4, 4, 4)
            Case 178 'Level 2
                PaletteToRGB = Color.FromArgb(255, 8, 8, 8)
            Case 179 'Level 3
                PaletteToRGB = Color.FromArgb(255, 12, 12, 12)
            Case 180 'Level 4
                PaletteToRGB = Color.FromArgb(255, 16, 16, 16)
            Case 181 'Level 5
                PaletteToRGB = Color.FromArgb(255, 20, 20, 20)
            Case 182 'Level 6
                PaletteToRGB = Color.FromArgb(255, 24, 24, 24)
            Case 183 'Level 7
                PaletteToRGB = Color.FromArgb(255, 28, 28, 28)
            Case 184 'Level 8
                PaletteToRGB = Color.FromArgb(255, 32, 32, 32)
            Case 185 'Level 9
                PaletteToRGB = Color.FromArgb(255, 36, 36, 36)
            Case 186 'Level 10
                PaletteToRGB = Color.FromArgb(255, 40, 40, 40)
            Case 187 'Level 11
                PaletteToRGB = Color.FromArgb(255, VK_SNAPSHOT, VK_SNAPSHOT, VK_SNAPSHOT)
            Case 188 'Level 12
                PaletteToRGB = Color.FromArgb(255, 48, 48, 48)
            Case 189 'Level 13
                PaletteToRGB = Color.FromArgb(255, 52, 52, 52)
            Case 190 'Level 14
                PaletteToRGB = Color.FromArgb(255, 56, 56, 56)
            Case 191 'Level 15
                PaletteToRGB = Color.FromArgb(255, 60, 60, 60)
            Case 192 'Level 16
                PaletteToRGB = Color.FromArgb(255, 64, 64, 64)
            Case 193 'Level 17
                PaletteToRGB = Color.FromArgb(255, 68, 68, 68)
            Case 194 'Level 18
                PaletteToRGB = Color.FromArgb(255, 72, 72, 72)
            Case 195 'Level 19
                PaletteToRGB = Color.FromArgb(255, 76, 76, 76)
            Case 196 'Level 20
                PaletteToRGB = Color.FromArgb(255, 80, 80, 80)
            Case 197 'Level 21
                PaletteToRGB = Color.FromArgb(255, 84, 84, 84)
            Case 198 'Level 22
                PaletteToRGB = Color.FromArgb(255, 88, 88, 88)
            Case 199 'Level 23
                PaletteToRGB = Color.FromArgb(255, 92, 92, 92)
            Case 200 'Level 24
                PaletteToRGB = Color.FromArgb(255, 96, 96, 96)
            Case 201 'Level 25
                PaletteToRGB = Color.FromArgb(255, 100, 100, 100)
            Case 202 'Level 26
                PaletteToRGB = Color.FromArgb(255, 104, 104, 104)
            Case 203 'Level 27
                PaletteToRGB = Color.FromArgb(255, 108, 108, 108)
            Case 204 'Level 28
                PaletteToRGB = Color.FromArgb(255, 112, 112, 112)
            Case 205 'Level 29
                PaletteToRGB = Color.FromArgb(255, 116, 116, 116)
            Case 206 'Level 30
                PaletteToRGB = Color.FromArgb(255, 120, 120, 120)
            Case 207 'Level 31
                PaletteToRGB = Color.FromArgb(255, 124, 124, 124)
            Case 208 'Level 32
                PaletteToRGB = Color.FromArgb(255, 128, 128, 128)
            Case 209 'Level 33
                PaletteToRGB = Color.FromArgb(255, 132, 132, 132)
            Case 210 'Level 34
                PaletteToRGB = Color.FromArgb(255, 136, 136, 136)
            Case 211 'Level 35
                PaletteToRGB = Color.FromArgb(255, 140, 140, 140)
            Case 212 'Level 36
                PaletteToRGB = Color.FromArgb(255, 144, 144, 144)
            Case 213 'Level 37
                PaletteToRGB = Color.FromArgb(255, 148, 148, 148)
            Case 214 'Level 38
                PaletteToRGB = Color.FromArgb(255, 152, 152, 152)
            Case 215 'Level 39
                PaletteToRGB = Color.FromArgb(255, 156, 156, 156)
            Case 216 'Level 40
                PaletteToRGB = Color.FromArgb(255, 160, 160, 160)
            Case 217 'Level 41
                PaletteToRGB = Color.FromArgb(255, 164, 164, 164)
            Case 218 'Level 42
                PaletteToRGB = Color.FromArgb(255, 168, 168, 168)
            Case 219 'Level 43
                PaletteToRGB = Color.FromArgb(255, 172, 172, 172)
            Case 220 'Level 44
                PaletteToRGB = Color.FromArgb(255, 176, 176, 176)
            Case 221 'Level 45
                PaletteToRGB = Color.FromArgb(255, 180, 180, 180)
            Case 222 'Level 46
                PaletteToRGB = Color.FromArgb(255, 184, 184, 184)
            Case 223 'Level 47
                PaletteToRGB = Color.FromArgb(255, 188, 188, 188)
            Case 224 'Level 48
                PaletteToRGB = Color.FromArgb(255, 192, 192, 192)
            Case 225 'Level 49
                PaletteToRGB = Color.FromArgb(255, 196, 196, 196)
            Case 226 'Level 50
                PaletteToRGB = Color.FromArgb(255, 200, 200, 200)
            Case 227 'Level 51
                PaletteToRGB = Color.FromArgb(255, 204, 204, 204)
            Case 228 'Level 52
                PaletteToRGB = Color.FromArgb(255, 208, 208, 208)
            Case 229 'Level 53
                PaletteToRGB = Color.FromArgb(255, 212, 212, 212)
            Case 230 'Level 54
                PaletteToRGB = Color.FromArgb(255, 216, 216, 216)
            Case 231 'Level 55
                PaletteToRGB = Color.FromArgb(255, 220, 220, 220)
            Case 232 'Level 56
                PaletteToRGB = Color.FromArgb(255, 224, 224, 224)
            Case 233 'Level 57
                PaletteToRGB = Color.FromArgb(255, 228, 228, 228)
            Case 234 'Level 58
                PaletteToRGB = Color.FromArgb(255, 232, 232, 232)
            Case 235 'Level 59
                PaletteToRGB = Color.FromArgb(255, 236, 236, 236)
            Case 236 'Level 60
                PaletteToRGB = Color.FromArgb(255, 240, 240, 240)
            Case 237 'Level 61
                PaletteToRGB = Color.FromArgb(255, 244, 244, 244)
            Case 238 'Level 62
                PaletteToRGB = Color.FromArgb(255, 248, 248, 248)
            ' Level 63 gives 255 rather than 63 × 4 = 252, so the top of the ramp is identical to
            ' the white entries that follow it.
            Case 239 'Level 63
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            ' Indices 240 to 255 share the same full white as level 63, so every index from 239
            ' upward looks the same on screen.
            Case 240 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 241 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 242 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 243 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 244 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 245 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 246 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 247 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 248 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 249 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 250 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 251 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 252 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 253 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 254 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
            Case 255 'White
                PaletteToRGB = Color.FromArgb(255, 255, 255, 255)
        End Select
    End Function
    '---------------------------------------------------------------------
    ' First generation connecion manager - checks for connection status and connects if serial
    ' port id unconnected
    '---------------------------------------------------------------------
    Sub ConnectionManagerOLD()
        'Read version information if connected
        Dim VersionBuffer(3) As Byte
        ' The port object is created lazily, from the saved port name and rate, whenever it is
        ' Nothing. That lets the disconnected branch below call Close and set PortName on it
        ' without its own null check. The port is not opened here.
        If SerialPort1 Is Nothing Then
            SerialPort1 = New SerialPort(Connection.PortName, Connection.BaudRate)
            ' The 512 KiB receive buffer is set while the port is still closed, because SerialPort
            ' refuses a change to this property on an open port.
            SerialPort1.ReadBufferSize = 512 * 1024
        End If
        ' On the connected path, the link is verified by a request-and-reply exchange on every
        ' call. Each failure ends with Connected cleared, the status image switched and
        ' MenuBar_Update run, so the next call takes the reconnect path instead.
        If Connection.Connected Then
            Dim Timeout As Date
            Dim SerialByte(1) As Byte
            ' The deadline is taken before the write, so the 500 ms covers both sending the
            ' request and waiting for the reply.
            Timeout = Now.AddMilliseconds(500)
            ' Only element 0 is sent, because Write is given a count of 1 even though the array
            ' holds two bytes.
            SerialByte(0) = &HCB
            Try
                ' Stale input is discarded before the request, so the byte count checked below
                ' reflects only the reply to this request.
                If SerialPort1.IsOpen Then
                    'Requesting Version Information
                    SerialPort1.DiscardInBuffer()
                    SerialPort1.Write(SerialByte, 0, 1)
                    ' This busy-waits until the deadline. The early exit needs exactly four bytes
                    ' waiting; if more than four arrive, the loop spins for the full 500 ms. The
                    ' check after the loop still accepts that case, because it rejects only fewer
                    ' than four.
                    Do Until Now >= Timeout
                        If (SerialPort1.BytesToRead = 4) Then Exit Do
                    Loop
                    ' Zero to three bytes by the deadline is handled as a lost device. The port is
                    ' closed but SerialPort1 is kept, so the reconnect path can rename and reopen
                    ' the same object.
                    If (SerialPort1.BytesToRead < 4) Then 'if less then 4 bytes we have disconnected
                        'CHANNEL D DISCONNECTED
                        TSB_ConnectionStatus.Image = My.Resources.Disconnected
                        Connection.Connected = False
                        MenuBar_Update()
                        SerialPort1.Close()
                        Exit Sub
                    Else
                        SerialPort1.Read(VersionBuffer, 0, 4) 'should have our version packet ...
                        ' Only the first of the four bytes is tested, against two accepted values;
                        ' the other three are read but not examined here. A first byte matching
                        ' neither value is handled exactly like no reply.
                        If VersionBuffer(0) <> &H4D And VersionBuffer(0) <> &H54 Then
                            'did not receive a valid version packet so die..
                            'CHANNEL D DISCONNECTED
                            TSB_ConnectionStatus.Image = My.Resources.Disconnected
                            Connection.Connected = False
                            MenuBar_Update()
                            SerialPort1.Close()
                            Exit Sub
                        End If
                    End If
                Else
                    ' A port that is not open while Connected is set is dropped completely; the
                    ' next call recreates it from Connection.PortName and Connection.BaudRate at
                    ' the top of the method.
                    SerialPort1 = Nothing
                    TSB_ConnectionStatus.Image = My.Resources.Disconnected
                    Connection.Connected = False
                    MenuBar_Update()
                    Exit Sub
                End If
            Catch
                'we have disconnected so close out the serial port
                If SerialPort1 IsNot Nothing Then
                    If SerialPort1.IsOpen Then
                        SerialPort1.Close()
                    ElseIf SafeBaseStream IsNot Nothing Then
                        GC.SuppressFinalize(SafeBaseStream)
                    End If
                    SerialPort1 = Nothing
                    SafeBaseStream = Nothing
                End If
                ' The handler ends with the same three status steps as the other failure exits, so
                ' every failure on the connected path leaves the form showing disconnected.
                TSB_ConnectionStatus.Image = My.Resources.Disconnected
                Connection.Connected = False
                MenuBar_Update()
            End Try
        Else 'if POD is not connected then try to connect
            ' On the reconnect path, the port names reported by the system are compared with the
            ' set saved on an earlier call. A connection is attempted only when the count has
            ' grown by exactly one.
            Dim SerialPortNamesList As String()
            SerialPortNamesList = SerialPort.GetPortNames()
            ' With no ports at all, the method returns before reaching the refresh at the end, so
            ' the saved list keeps whatever set it last held.
            If SerialPortNamesList.Length = 0 Then Exit Sub
            ' An unchanged count also returns early and skips the refresh. A port swapped for
            ' another, leaving the count the same, is therefore never treated as a new port.
            If (SerialPortNamesList.Length = PortNamesListSave.Length) Then
                Exit Sub
            End If
            ' The empty Catch that closes this block discards any exception from the search, the
            ' open or the read. A failed attempt still falls through to the saved-list refresh
            ' below.
            Try
                'CHECKING FOR A NEW SERIAL PORT TO POSSIBLY CONNECT TO
                If SerialPortNamesList.Length = PortNamesListSave.Length + 1 Then
                    ' PortName cannot be changed on an open port, so the port is closed first.
                    ' SerialPort1 is never Nothing here, because the top of the method recreates
                    ' it whenever it is.
                    SerialPort1.Close()
                    'Find the new Serial Port name that just got added to our list
                    'say we had originaly 5 ports and just where added so therefore we will know the name
                    Array.Sort(SerialPortNamesList)
                    Array.Sort(PortNamesListSave)
                    ' Both lists are sorted in place just before this loop, so the names line up
                    ' index by index and the first index where they differ is the added port. The
                    ' last-index test comes before the comparison because the saved list is one
                    ' shorter; this keeps PortNamesListSave(saveloop) from being read past its
                    ' end. Example: saved COM1, COM3 against COM1, COM2, COM3 stops at index 1
                    ' with COM2. Saved COM1, COM3 against COM1, COM3, COM4 reaches index 2, the
                    ' last one, and takes COM4.
                    For saveloop = 0 To SerialPortNamesList.Length - 1
                        If saveloop = SerialPortNamesList.Length - 1 Then
                            'Since will be at the end we can find it this way
                            SerialPort1.PortName = SerialPortNamesList(saveloop)
                            Exit For
                        ElseIf String.Compare(SerialPortNamesList(saveloop), PortNamesListSave(saveloop)) <> 0 Then
                            'Not at the end but we can find it because the names should be in order
                            SerialPort1.PortName = SerialPortNamesList(saveloop)
                            Exit For
                        End If
                    Next
                    ' If opening the chosen port throws, for example because another program holds
                    ' it, the empty Catch below swallows the error and the saved list is still
                    ' refreshed.
                    SerialPort1.Open()
                    ' The base stream is kept so that the exception handler on the connected path
                    ' can suppress its finalizer if the port is later found closed.
                    SafeBaseStream = SerialPort1.BaseStream
                    ' A plain 300 ms busy-wait gives the device time to send data on its own;
                    ' nothing is written to the port before the byte count is checked.
                    Dim Timeout = Now.AddMilliseconds(300)
                    'wait for some data to come in.. if we already connected at 115200 this is not gona give anything..
                    Do Until Timeout <= Now
                    Loop
                    ' Only the first four waiting bytes are examined. The rate is first set to
                    ' zero so that a value above zero afterwards marks a recognised packet. With
                    ' fewer than four bytes, the rate is left untouched and the code falls through
                    ' to the refresh.
                    If SerialPort1.BytesToRead >= 4 Then
                        Connection.BaudRate = 0
                        SerialPort1.Read(VersionBuffer, 0, 4) 'should have our version packet ...
                        ' The four tests cover the four rotations of one repeating four-byte
                        ' pattern: two equal fixed bytes, a third fixed byte, then a rate code.
                        ' The code is found whichever byte the read happened to start on. In each
                        ' test, the one unchecked position is the rate code handed to
                        ' BRRToBaudRate. For example, a read of &H54, &H49, code, &H54 matches the
                        ' second test and passes byte 2.
                        If VersionBuffer(0) = &H54 And VersionBuffer(1) = &H54 And VersionBuffer(2) = &H49 Then
                            Connection.BaudRate = BRRToBaudRate(VersionBuffer(3))
                        End If
                        If VersionBuffer(0) = &H54 And VersionBuffer(1) = &H49 And VersionBuffer(3) = &H54 Then
                            Connection.BaudRate = BRRToBaudRate(VersionBuffer(2))
                        End If
                        If VersionBuffer(0) = &H49 And VersionBuffer(2) = &H54 And VersionBuffer(3) = &H54 Then
                            Connection.BaudRate = BRRToBaudRate(VersionBuffer(1))
                        End If
                        If VersionBuffer(1) = &H54 And VersionBuffer(2) = &H54 And VersionBuffer(3) = &H49 Then
                            Connection.BaudRate = BRRToBaudRate(VersionBuffer(0))
                        End If
                        ' On a match, the port is marked connected and the leftover repeats of the
                        ' packet are discarded, so later exchanges start from an empty buffer.
                        ' Returning here also leaves PortNamesListSave holding the set from before
                        ' this port appeared.
                        If Connection.BaudRate > 0 Then
                            Connection.Connected = True
                            TSB_ConnectionStatus.Image = My.Resources.Connected
                            ' Refresh makes the toolbar repaint immediately instead of waiting for
                            ' the next paint message, so the connected image shows at once.
                            MainToolStrip.Refresh()
                            SerialPort1.DiscardInBuffer()
                            Exit Sub
                        Else
                            ' No rotation matched, so the rate is restored to 115200 rather than
                            ' left at zero. The port stays open, and the refresh below records the
                            ' new list, so later calls see an unchanged count and do not retry
                            ' this port.
                            Connection.BaudRate = 115200
                        End If
                    End If
                End If
            Catch
            End Try
            ' This runs whenever no connection was made. The saved list is replaced with the
            ' current names, so the next call compares against this set. Example: removing a port
            ' drops the count from 3 to 2 and 2 is saved, so plugging it back in later shows up as
            ' exactly one added port.
            Try
                'this bit of code exists to reset the PortNamesListSave so our clever disconnect code works!
                Array.Clear(PortNamesListSave, 0, PortNamesListSave.Length)
                ' Clear, Resize and CopyTo together leave the saved array exactly as long as the
                ' current list, holding the same names. The names are in sorted order when the
                ' search above ran.
                Array.Resize(PortNamesListSave, SerialPortNamesList.Length)
                SerialPortNamesList.CopyTo(PortNamesListSave, 0)
            Catch
            End Try
        End If
    End Sub

End Class
