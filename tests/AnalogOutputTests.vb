Imports System.Runtime.InteropServices
Imports Xunit
Imports Sys.USB3102A_64

''' <summary>
''' Each test opens card 0; the AO side has 2 channels and one +/-10 V range.
''' </summary>
Public Class AnalogOutputTests
    ''' <summary>
    ''' Enables both channels at 3 samples per channel and 1000 Hz, leaving the range fields at
    ''' their defaults.
    ''' </summary>
    Private Shared Function BothChannels(mode As Integer) As USB3102A_AO_PARAM
        Dim p As New USB3102A_AO_PARAM
        p.CHParam0.bChannelEn = 1
        p.CHParam1.bChannelEn = 1
        p.nSampleMode = mode
        p.nSampsPerChan = 3
        p.fSampleRate = 1000
        Return p
    End Function

    <Fact>
    Public Sub GeneratesOutputsThatInputReads()
        Dim hDevice = USB3102A_DEV_Create(0, 0)
        Dim sampEvent As IntPtr, written, avail, read As UInt32, status As USB3102A_AO_STATUS
        Dim volts(1) As Double, codes(1) As Int16
        ' A parameter set with no channel enabled is rejected with ERROR_TASK_FAIL.
        Assert.False(USB3102A_AO_InitTask(hDevice, New USB3102A_AO_PARAM, sampEvent))
        Assert.Equal(ERROR_TASK_FAIL, Marshal.GetLastWin32Error())

        Assert.True(USB3102A_AO_InitTask(hDevice, BothChannels(USB3102A_AO_SAMPMODE_ONE_DEMAND), sampEvent))
        ' On +/-10 V one code is 20/65536 V. So -16384 reads back as -5.0 V, and 32767 as
        ' 32767*20/65536, about 9.99969 V.
        Assert.True(USB3102A_AO_WriteBinary(hDevice, {-16384S, 32767S}, 1, written, avail, 1))
        Assert.True(USB3102A_AO_ReadbackAnalog(hDevice, volts))
        Assert.Equal({-5.0, 32767 * 20 / 65536}, volts)
        Assert.True(USB3102A_AO_WriteAnalog(hDevice, {2.5, -1.25}, 1, written, avail, 1))
        Assert.Equal(1UI, written)
        Assert.True(USB3102A_AO_ReadbackAnalog(hDevice, volts))
        Assert.Equal({2.5, -1.25}, volts)
        Assert.True(USB3102A_AO_ReadbackBinary(hDevice, codes))
        ' 2.5/(20/65536) = 8192 and -1.25/(20/65536) = -4096.
        Assert.Equal({8192S, -4096S}, codes)
        ' The outputs keep their last values after release, which is why AI below still reads
        ' -1.25 V on AO1.
        Assert.True(USB3102A_AO_ReleaseTask(hDevice))

        ' AI reads the present output AO1 and its negative.
        Dim ai = AnalogInputTests.TwoChannelTask(USB3102A_AI_SAMPMODE_ONE_DEMAND), samples(1) As Double
        ' Both AI channels sample the same internal signal, so both entries match. NAO1 is AO1
        ' negated, and 1.25 V fits the +/-2 V range of channel 1.
        For Each signal In {USB3102A_AI_SAMPSIGNAL_AO1, USB3102A_AI_SAMPSIGNAL_NAO1}
            ai.nSampleSignal = signal
            Assert.True(USB3102A_AI_InitTask(hDevice, ai, sampEvent))
            Assert.True(USB3102A_AI_ReadAnalog(hDevice, samples, 1, read, avail, 1))
            Dim expected = If(signal = USB3102A_AI_SAMPSIGNAL_AO1, -1.25, 1.25)
            Assert.Equal({expected, expected}, samples)
        Next
        Assert.True(USB3102A_AI_ReleaseTask(hDevice))

        ' A FINITE task with a trigger plays its buffer on the soft trigger and ends on the last samples.
        Dim p = BothChannels(USB3102A_AO_SAMPMODE_FINITE)
        p.bDTriggerEn = 1
        Assert.True(USB3102A_AO_InitTask(hDevice, p, sampEvent))
        ' Four interleaved pairs are offered, but nSampsPerChan is 3. Only 3 per channel are
        ' taken, and the 5/-5 pair is dropped.
        Assert.True(USB3102A_AO_WriteAnalog(hDevice, {1.25, -1.25, 2.5, -2.5, 3.75, -3.75, 5, -5}, 4, written, avail, 1))
        Assert.Equal({3UI, 0UI}, {written, avail})
        Assert.True(USB3102A_AO_StartTask(hDevice))
        ' With the trigger enabled, the task waits after starting. The outputs still hold 2.5 V on
        ' AO0 and -1.25 V on AO1 from the ONE_DEMAND writes.
        Assert.False(USB3102A_AO_WaitUntilTaskDone(hDevice, 0))
        Assert.True(USB3102A_AO_ReadbackAnalog(hDevice, volts))
        Assert.Equal({2.5, -1.25}, volts)
        Assert.True(USB3102A_AO_SendSoftTrig(hDevice))
        Assert.True(USB3102A_AO_ReadbackAnalog(hDevice, volts))
        ' After the soft trigger, all three pairs play and the outputs rest on the last pair
        ' written, 3.75/-3.75.
        Assert.Equal({3.75, -3.75}, volts)
        Assert.True(USB3102A_AO_GetStatus(hDevice, status))
        Assert.Equal({1UI, 1UI, 1UI}, {status.bTaskDone, status.bTriggered, status.nStartTaskCnt})
        Assert.Equal(3UL, status.nSampsPerChanAcquired)
        Assert.True(USB3102A_AO_WaitUntilTaskDone(hDevice, 1))
        Assert.True(USB3102A_AO_StopTask(hDevice))
        Assert.True(USB3102A_AO_ReleaseTask(hDevice))
        ' Writing after ReleaseTask fails.
        Assert.False(USB3102A_AO_WriteAnalog(hDevice, volts, 1, written, avail, 1))
        Assert.True(USB3102A_DEV_Release(hDevice))
    End Sub

    <Fact>
    Public Sub DescribesOutputRangeAndScales()
        Dim hDevice = USB3102A_DEV_Create(0, 0)
        Dim info As USB3102A_AO_MAIN_INFO, rate As USB3102A_AI_SAMP_RATE_INFO
        Dim aoRange As USB3102A_AO_VOLT_RANGE_INFO, range As USB3102A_AI_VOLT_RANGE_INFO
        Assert.True(USB3102A_AO_GetMainInfo(hDevice, info))
        ' The card has 2 channels, so channel index 2 is rejected at 270.
        Assert.Equal({2UI, 1UI}, {info.nChannelCount, info.nSampRangeCount})
        Assert.True(USB3102A_AO_GetRateInfo(hDevice, rate))
        Assert.True(rate.fMaxRate > rate.fMinRate AndAlso rate.fMinRate > 0)
        Assert.True(USB3102A_AO_GetVoltRangeInfo(hDevice, 1, USB3102A_AO_SAMPRANGE_N10_P10V, aoRange))
        Assert.Equal({10.0, -10.0, 20 / 65536}, {aoRange.fMaxVolt, aoRange.fMinVolt, aoRange.fCodeWidth})
        Assert.False(USB3102A_AO_GetVoltRangeInfo(hDevice, 2, USB3102A_AO_SAMPRANGE_N10_P10V, aoRange))
        Assert.Equal(ERROR_TASK_FAIL, Marshal.GetLastWin32Error())

        Assert.True(USB3102A_AI_GetVoltRangeInfo(hDevice, 0, USB3102A_AI_SAMPRANGE_N10_P10V, range))
        Dim codes(2) As Int16, back(2) As Double, scaled As UInt32
        ' The AO scale functions take the AI range record for +/-10 V. The 12 V input clips to
        ' 32767, which scales back to 32767*20/65536 rather than 12.
        Assert.True(USB3102A_AO_ScaleVoltToBin(range, codes, {2.5, -1.25, 12}, 3, scaled))
        Assert.Equal({8192S, -4096S, 32767S}, codes)
        Assert.True(USB3102A_AO_ScaleBinToVolt(range, back, codes, 3, scaled))
        Assert.Equal({2.5, -1.25, 32767 * 20 / 65536}, back)
        Assert.Equal(3UI, scaled)
        Assert.True(USB3102A_DEV_Release(hDevice))
    End Sub

    <Fact>
    Public Sub VerifiesSavesAndResetsOutputParameters()
        Dim hDevice = USB3102A_DEV_Create(0, 0)
        Dim rate As USB3102A_AI_SAMP_RATE_INFO, sampEvent As IntPtr, loaded, defaults As USB3102A_AO_PARAM
        Assert.True(USB3102A_AO_GetRateInfo(hDevice, rate))
        Dim p = BothChannels(USB3102A_AO_SAMPMODE_CONTINUOUS)
        p.fSampleRate = rate.fMaxRate + 1
        Assert.False(USB3102A_AO_InitTask(hDevice, p, sampEvent))
        Assert.Equal(ERROR_RATE_OVER_RANGE, Marshal.GetLastWin32Error())

        ' Disabling both channels gives VerifyParam something to correct. It re-enables CHParam0
        ' and clamps the rate to the maximum.
        p.CHParam0.bChannelEn = 0
        p.CHParam1.bChannelEn = 0
        Assert.True(USB3102A_AO_VerifyParam(hDevice, p))
        Assert.Equal(rate.fMaxRate, p.fSampleRate)
        Assert.Equal(1UI, p.CHParam0.bChannelEn)
        Assert.True(USB3102A_AO_SaveParam(hDevice, p))
        Assert.True(USB3102A_AO_LoadParam(hDevice, loaded))
        Assert.Equal(p, loaded)

        ' This follows the same reset pattern as the AI test: the defaults differ from p, replace
        ' the saved set and are valid for InitTask.
        Assert.True(USB3102A_AO_ResetParam(hDevice, defaults))
        Assert.NotEqual(p, defaults)
        Assert.True(USB3102A_AO_LoadParam(hDevice, loaded))
        Assert.Equal(defaults, loaded)
        Assert.True(USB3102A_AO_InitTask(hDevice, defaults, sampEvent))
        Assert.True(USB3102A_AO_ReleaseTask(hDevice))
        Assert.True(USB3102A_DEV_Release(hDevice))
    End Sub
End Class
