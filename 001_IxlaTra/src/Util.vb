''' <summary>
''' Lookups shared by the trace, the Telcordia reader, the summary tab and the printed report.
''' Wavelengths are in picometres, so 1310000 is 1310 nm.
''' </summary>
Public Module Util

    ''' <summary>
    ''' The six wavelengths that have limits of their own in a test standard. Any other wavelength
    ''' is shown as a DWDM channel.
    ''' </summary>
    Public Function isStandardWavelength(ByVal WavelengthInPicometers As Integer) As Boolean
        Select Case WavelengthInPicometers
            Case 850000, 1300000, 1310000, 1490000, 1550000, 1625000
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Picks the link loss limit (Attenuation False) or the attenuation limit of st for a
    ''' wavelength, as Class_OTDR_Summary_Tab does by hand: 1310000 gives maxLinkLossAt1310 or
    ''' maxAttenuationAt1310. Any other wavelength gives a limit that is off, with a value of 0.
    ''' </summary>
    Private Function GetLimitFromStandardByWavelength(ByVal st As frmMain.TestStandardClass, ByVal WavelengthInPicometers As Integer, ByVal Attenuation As Boolean) As Object
        Select Case WavelengthInPicometers
            Case 850000 : Return If(Attenuation, CObj(st.maxAttenuationAt850), st.maxLinkLossAt850)
            Case 1300000 : Return If(Attenuation, CObj(st.maxAttenuationAt1300), st.maxLinkLossAt1300)
            Case 1310000 : Return If(Attenuation, CObj(st.maxAttenuationAt1310), st.maxLinkLossAt1310)
            Case 1490000 : Return If(Attenuation, CObj(st.maxAttenuationAt1490), st.maxLinkLossAt1490)
            Case 1550000 : Return If(Attenuation, CObj(st.maxAttenuationAt1550), st.maxLinkLossAt1550)
            Case 1625000 : Return If(Attenuation, CObj(st.maxAttenuationAt1625), st.maxLinkLossAt1625)
        End Select
        Return New frmMain.Standard_LinkLossAt850
    End Function

    Public Function GetMaxLinkLossEnabledFromStandardByWavelength(ByVal st As frmMain.TestStandardClass, ByVal WavelengthInPicometers As Integer) As Boolean
        Return GetLimitFromStandardByWavelength(st, WavelengthInPicometers, False).Enabled
    End Function
    Public Function GetMaxLinkLossFromStandardByWavelength(ByVal st As frmMain.TestStandardClass, ByVal WavelengthInPicometers As Integer) As Double
        Return GetLimitFromStandardByWavelength(st, WavelengthInPicometers, False).Value
    End Function
    Public Function GetMaxAttenuationEnabledFromStandardByWavelength(ByVal st As frmMain.TestStandardClass, ByVal WavelengthInPicometers As Integer) As Boolean
        Return GetLimitFromStandardByWavelength(st, WavelengthInPicometers, True).Enabled
    End Function
    Public Function GetMaxAttenuationFromStandardByWavelength(ByVal st As frmMain.TestStandardClass, ByVal WavelengthInPicometers As Integer) As Double
        Return GetLimitFromStandardByWavelength(st, WavelengthInPicometers, True).Value
    End Function

    ''' <summary>
    ''' The averaging setting 1 to 6 is the instrument's scan time, in the order of its Set Average
    ''' menu. Any other number is an average count and is shown as it is.
    ''' </summary>
    Public Function GetScanTimeFromNumAverageSetting(ByVal NumAverages As Int32) As String
        Select Case NumAverages
            Case 1 : Return "Real Time"
            Case 2 : Return "15 Seconds"
            Case 3 : Return "60 Seconds"
            Case 4 : Return "4 Minutes"
            Case 5 : Return "16 Minutes"
            Case 6 : Return "40 Minutes"
        End Select
        Return NumAverages.ToString
    End Function

    ''' <summary>
    ''' The ITU channel of a DWDM wavelength, by the OSA's rule (channel = frequency in THz * 10 -
    ''' 1900) and in the "ch_N" form of TryParse_ChannelWavelengthFrequency. 1550120 pm is 193.40
    ''' THz and gives "ch_34".
    ''' </summary>
    Public Function DWDMWavelengthInPicometersToChannelAsString(ByVal WavelengthInPicometers As Integer) As String
        ' 299792458 divided by a wavelength in pm is the frequency in THz.
        Dim Channel As Double = 299792458.0 / WavelengthInPicometers * 10 - 1900
        Return "ch_" & Math.Round(Channel).ToString
    End Function

End Module
