Public Class PassFailTests

    <Fact>
    Public Sub TestStandardJudgesTheLinkByTheLimitsOfTheTraceWavelength()
        Dim st As New frmMain.TestStandardClass
        st.maxLinkLossAt1310.SetAndEnable(2.0)
        st.maxAttenuationAt1310.SetAndEnable(0.3)
        ' A 1550 nm limit the link would fail must not apply to a 1310 nm trace.
        st.maxAttenuationAt1550.SetAndEnable(0.1)
        Dim t As New OTDR_Trace_Class
        t.TestStandard = st
        t.WavelengthInPicometers = 1310000
        t.Link.DistanceInKilometers = 10.0
        t.Link.Loss = 2.5

        t.DeterminePassFail()

        Assert.False(t.Pass)
        Assert.False(t.Link.LossPass)
        Assert.True(t.Link.AttPass)
        Assert.EndsWith("2.00", t.FailReason)
    End Sub

End Class
