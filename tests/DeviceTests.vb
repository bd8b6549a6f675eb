Imports System.Runtime.InteropServices
Imports Xunit
Imports Sys.USB3102A_64

' The stand-in's state is shared by the whole process, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Two cards are visible, at logical indices 0 and 1.
''' </summary>
Public Class DeviceTests
    <Fact>
    Public Sub FindsOpensAndReleasesCards()
        Assert.Equal(2UI, USB3102A_DEV_GetCount())
        Dim lgc, phys, speed As UInt32
        For Each byPhys In {0, 1}
            ' Both byPhys values report logical and physical index 1 for logical index 1.
            Dim hDevice = USB3102A_DEV_Create(1, byPhys)
            Assert.NotEqual(IntPtr.Zero, hDevice)
            Assert.True(USB3102A_DEV_GetCurrentIdx(hDevice, lgc, phys))
            Assert.Equal({1UI, 1UI}, {lgc, phys})
            Assert.True(USB3102A_DEV_GetSpeed(hDevice, speed))
            Assert.True(USB3102A_DEV_Release(hDevice))
            ' A released handle is no longer accepted: GetSpeed fails with ERROR_TASK_FAIL.
            Assert.False(USB3102A_DEV_GetSpeed(hDevice, speed))
            Assert.Equal(ERROR_TASK_FAIL, Marshal.GetLastWin32Error())
        Next
        ' Logical index 2 is past the two cards, so Create returns a zero handle.
        Assert.Equal(IntPtr.Zero, USB3102A_DEV_Create(2, 0))
    End Sub
End Class
