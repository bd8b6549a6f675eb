Imports Xunit
Imports Sys.USB3102A

' Runs through the Friend module USB3102A, whose Declare statements bind USB3102A.dll.
Public Class Declarations32Tests
    <Fact>
    Public Sub WritesOutputThatInputReads()
        ' Card 1 is used. AO0 alone feeds a one-channel ONE_DEMAND AI task, and neither task is
        ' started. -7.5 V must come back exactly.
        Dim hDevice = USB3102A_DEV_Create(1, 0)
        Dim ao As New USB3102A_AO_PARAM, ai As New USB3102A_AI_PARAM, sampEvent As IntPtr
        Dim written, read, avail As UInteger, samples(0) As Double
        ao.CHParam0.bChannelEn = 1
        ao.nSampleMode = USB3102A_AO_SAMPMODE_ONE_DEMAND
        Assert.True(USB3102A_AO_InitTask(hDevice, ao, sampEvent))
        Assert.True(USB3102A_AO_WriteAnalog(hDevice, {-7.5}, 1, written, avail, 1))
        ai.nSampChanCount = 1
        ai.nSampleSignal = USB3102A_AI_SAMPSIGNAL_AO0
        ai.nSampleMode = USB3102A_AI_SAMPMODE_ONE_DEMAND
        Assert.True(USB3102A_AI_InitTask(hDevice, ai, sampEvent))
        Assert.True(USB3102A_AI_ReadAnalog(hDevice, samples, 1, read, avail, 1))
        Assert.Equal(-7.5, samples(0))
        Assert.True(USB3102A_AO_ReleaseTask(hDevice))
        Assert.True(USB3102A_AI_ReleaseTask(hDevice))
        Assert.True(USB3102A_DEV_Release(hDevice))
    End Sub
End Class
