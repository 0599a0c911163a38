' Keeps the chosen distance unit in the application settings and converts distances by multiplying
' by a fixed factor. SetTo and the three Set_ shortcuts write My.Settings.Units, and GetCurrent
' reads it back, so every Convert_ call uses whichever unit was stored last. GetScaleFactor picks
' its factor first by source unit, then by target unit. For example, with MILES stored,
' Convert_FromCurrent_ToKilometers(2) returns 2 × 1.609339952468872, about 3.2187. A pair
' involving UNKNOWN matches no branch, so the function ends without a Return and yields 0.
' Get_Printable_Suffix gives a two-letter label per unit, or "??" for anything else.
Partial Public Class UoM

    Enum Unit
        KILOMETERS
        METERS
        KILOFEET
        FEET
        MILES
        UNKNOWN ' Must always be last entry
    End Enum

    Public Shared Sub Set_Kilofeet()
        Call SetTo(Unit.KILOFEET)
    End Sub
    Public Shared Sub Set_Kilometers()
        Call SetTo(Unit.KILOMETERS)
    End Sub
    Public Shared Sub Set_Miles()
        Call SetTo(Unit.MILES)
    End Sub

    Public Shared Sub SetTo(ByVal u As Unit)
        My.Settings.Units = u
    End Sub
    Public Shared Function GetCurrent() As Unit
        Return My.Settings.Units
    End Function
    Public Shared Function GetScaleFactor(ByVal ConvertFrom As Unit, ByVal ConvertTo As Unit) As Double
        If ConvertFrom = Unit.KILOMETERS Then
            If ConvertTo = Unit.KILOMETERS Then
                Return 1
            ElseIf ConvertTo = Unit.METERS Then
                Return 1000
            ElseIf ConvertTo = Unit.KILOFEET Then
                Return 3.2808399200439453
            ElseIf ConvertTo = Unit.FEET Then
                Return 3280.840087890625
            ElseIf ConvertTo = Unit.MILES Then
                Return 0.6213709712028503
            End If

        ElseIf ConvertFrom = Unit.METERS Then
            If ConvertTo = Unit.KILOFEET Then
                Return 0.0032808000687509775
            ElseIf ConvertTo = Unit.FEET Then
                Return 3.2808001041412354
            ElseIf ConvertTo = Unit.METERS Then
                Return 1
            ElseIf ConvertTo = Unit.KILOMETERS Then
                Return 0.0010000000474974513
            ElseIf ConvertTo = Unit.MILES Then
                Return 0.0006213709712028503
            End If

        ElseIf ConvertFrom = Unit.KILOFEET Then
            If ConvertTo = Unit.KILOFEET Then
                Return 1
            ElseIf ConvertTo = Unit.FEET Then
                Return 1000
            ElseIf ConvertTo = Unit.METERS Then
                Return 304.79998779296875
            ElseIf ConvertTo = Unit.KILOMETERS Then
                Return 0.30480000376701355
            ElseIf ConvertTo = Unit.MILES Then
                Return 0.1893939971923828
            End If

        ElseIf ConvertFrom = Unit.FEET Then
            If ConvertTo = Unit.KILOFEET Then
                Return 0.0010000000474974513
            ElseIf ConvertTo = Unit.FEET Then
                Return 1
            ElseIf ConvertTo = Unit.METERS Then
                Return 0.30480000376701355
            ElseIf ConvertTo = Unit.KILOMETERS Then
                Return 0.00030479999259114265
            ElseIf ConvertTo = Unit.MILES Then
                Return 0.0001893940061563626
            End If

        ElseIf ConvertFrom = Unit.MILES Then
            If ConvertTo = Unit.MILES Then
                Return 1
            ElseIf ConvertTo = Unit.METERS Then
                Return 1609.3399658203125
            ElseIf ConvertTo = Unit.KILOMETERS Then
                Return 1.609339952468872
            ElseIf ConvertTo = Unit.KILOFEET Then
                Return 5.28000020980835
            ElseIf ConvertTo = Unit.FEET Then
                Return 5280
            End If
        End If
    End Function
    Public Shared Function Convert_FromCurrent_ToKilometers(ByVal D As Double) As Double
        Return D * UoM.GetScaleFactor(UoM.GetCurrent, UoM.Unit.KILOMETERS)
    End Function
    Public Shared Function Convert_FromCurrent_ToMeters(ByVal D As Double) As Double
        Return D * UoM.GetScaleFactor(UoM.GetCurrent, UoM.Unit.METERS)
    End Function
    Public Shared Function Convert_FromCurrent_ToKilofeet(ByVal D As Double) As Double
        Return D * UoM.GetScaleFactor(UoM.GetCurrent, UoM.Unit.KILOFEET)
    End Function
    Public Shared Function Convert_FromCurrent_ToFeet(ByVal D As Double) As Double
        Return D * UoM.GetScaleFactor(UoM.GetCurrent, UoM.Unit.FEET)
    End Function
    Public Shared Function Convert_FromCurrent_ToMiles(ByVal D As Double) As Double
        Return D * UoM.GetScaleFactor(UoM.GetCurrent, UoM.Unit.MILES)
    End Function

    Public Shared Function Convert_FromKilometers_ToCurrent(ByVal D As Double) As Double
        Return D * UoM.GetScaleFactor(UoM.Unit.KILOMETERS, UoM.GetCurrent)
    End Function

    Public Shared Function Get_Printable_Suffix(ByVal unit As Unit) As String
        If unit = UoM.Unit.FEET Then
            Return "Ft"
        ElseIf unit = UoM.Unit.KILOFEET Then
            Return "Kf"
        ElseIf unit = UoM.Unit.KILOMETERS Then
            Return "Km"
        ElseIf unit = UoM.Unit.METERS Then
            Return "Mt"
        ElseIf unit = UoM.Unit.MILES Then
            Return "Mi"
        Else
            Return "??"
        End If
    End Function
End Class
