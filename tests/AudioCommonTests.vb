Imports Xunit

Namespace AudioCommon.Tests
    ''' <summary>
    ''' One class, so that the tests never share the global component at the same time.
    ''' </summary>
    Public Class AudioCommonTests
        Private lAudio As New Global.AudioCommon.AudioCommon()

        <Fact>
        Public Sub CheckOutPutDeviceAnswersZeroWhenTheQueryThrows()
            lAudio.CreateAudioDJObject(New Object())
            Assert.Equal(0, lAudio.CheckOutPutDevice())
        End Sub
    End Class
End Namespace
