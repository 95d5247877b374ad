Namespace AudioCommon.Tests
    ''' <summary>
    ''' One class, so that the tests never share the global component at the same time. Each test
    ''' hands its own stand-in (two output devices, one ASIO driver, two monitors) to AudioCommon,
    ''' as a caller does; sound.wav lasts 1000 ms.
    ''' </summary>
    Public Class AudioCommonTests
        Private lAudio As New Global.AudioCommon.AudioCommon()
        Private lStudio As AudioDjStudio = NewStudio({"ASIO card"})
        ''' <summary>
        ''' The file must be copied beside the test assembly, and the duration checks below rely on
        ''' its 1000 ms.
        ''' </summary>
        Private lSound As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sound.wav")

        ''' <summary>
        ''' The first device has driver type 0 and the second has driver type 1;
        ''' DevicesAreLabelledAndEachASIODriverStarted shows these becoming the [DS] and [ASIO]
        ''' labels.
        ''' </summary>
        Private Shared Function NewStudio(pAsioDrivers As String()) As AudioDjStudio
            Return New AudioDjStudio({("Speakers", 2S, 0), ("Studio out", 8S, 1)}, pAsioDrivers, {"Monitor 0", "Monitor 1"})
        End Function

        Public Sub New()
            lAudio.CreateAudioDJObject(lStudio)
        End Sub

        <Fact>
        Public Sub CreateAudioDJObjectHandsTheComponentToEveryMember()
            Dim lOther As AudioDjStudio = NewStudio({})
            ' The latest component handed over replaces the first, so InitSoundSystem reaches
            ' lOther and leaves lStudio without players.
            Assert.True(lAudio.CreateAudioDJObject(lOther))
            lAudio.InitSoundSystem(1, 0)
            Assert.Single(lOther.Players)
            Assert.Empty(lStudio.Players)
        End Sub

        <Fact>
        Public Sub CheckOutPutDeviceCountsOrAnswersZeroWhenTheQueryThrows()
            Assert.Equal(2, lAudio.CheckOutPutDevice())
            ' A plain Object has none of the component's members, so the calls fail, and the test
            ' expects 0 in place of an exception.
            lAudio.CreateAudioDJObject(New Object())
            Assert.Equal(0, lAudio.CheckOutPutDevice())
        End Sub

        <Fact>
        Public Sub InitDriveTypeAnswersTrueOrFalseWhenTheCallThrows()
            Assert.True(lAudio.InitDriveType(1))
            Assert.Equal(1, lStudio.DriverType)
            lAudio.CreateAudioDJObject(New Object())
            Assert.False(lAudio.InitDriveType(1))
        End Sub

        <Fact>
        Public Sub GetASIODriverInfoSetsDriverTypeThreeAndCounts()
            Dim lCount As Short
            Assert.True(lAudio.GetASIODriverInfo(lCount))
            ' One ASIO driver gives a count of 1, and the call leaves DriverType at 3.
            Assert.Equal({1, 3}, {lCount, lStudio.DriverType})
            lAudio.CreateAudioDJObject(New Object())
            Assert.False(lAudio.GetASIODriverInfo(lCount))
        End Sub

        <Fact>
        Public Sub DevicesAreLabelledAndEachASIODriverStarted()
            Dim lDevices As New Global.AudioCommon.CmdObj()
            Assert.True(lAudio.GetAllInputOutPutDevicesInfo(lDevices))
            ' Each output device is labelled by its driver type, 0 as [DS] and 1 as [ASIO], with
            ' its speaker count; the ASIO driver follows with no label and its name in
            ' InputDrivers.
            Assert.Equal({"[DS] Speakers (2 speakers available)", "[ASIO] Studio out (8 speakers available)", Nothing}, lDevices.InputOutPutDevicesList.Select(Function(pEntry) pEntry.DirectOutPutDevices))
            Assert.Equal("ASIO card", lDevices.InputOutPutDevicesList(2).InputDrivers)
            ' Only driver index 0 is started, and with a driver present no players are set up.
            Assert.Equal({0}, lStudio.ASIO.Started)
            Assert.Empty(lStudio.Players)
        End Sub

        <Fact>
        Public Sub WithNoASIODriverTheSoundSystemStartsWithOnePlayer()
            lStudio = NewStudio({})
            lAudio.CreateAudioDJObject(lStudio)
            Assert.True(lAudio.GetAllInputOutPutDevicesInfo(New Global.AudioCommon.CmdObj()))
            Assert.Single(lStudio.Players)
            Assert.Empty(lStudio.ASIO.Started)
        End Sub

        <Fact>
        Public Sub InitSoundSystemMakesNormalizedPlayersOnTheDevice()
            lAudio.InitSoundSystem(3, 1)
            Assert.Equal(3, lStudio.Players.Count)
            ' Every player takes its device from the second argument and has normalization
            ' enabled.
            Assert.All(lStudio.Players, Sub(pPlayer) Assert.True(pPlayer.Device = 1 And pPlayer.Normalization))
        End Sub

        <Fact>
        Public Sub AudioPlayerStatusFollowsEachCall()
            lAudio.InitSoundSystem(1, 0)
            lStudio.LoadSound(0, lSound)
            lAudio.StartAudioPlayer(0)
            Assert.Equal(AudioDjStudio.PlayerStatus.Playing, lAudio.GetPlayerstatus(0))
            lAudio.PauseAudioPlayer(0)
            lAudio.SeekAudioPlayer(0, 500)
            Assert.Equal(AudioDjStudio.PlayerStatus.Paused, lAudio.GetPlayerstatus(0))
            Assert.Equal(500, lAudio.GetCurrentPosition(0))
            lAudio.ResumeAudioPlayer(0)
            Assert.Equal(AudioDjStudio.PlayerStatus.Playing, lAudio.GetPlayerstatus(0))
            lAudio.StopAudioPlayer(0)
            Assert.Equal(AudioDjStudio.PlayerStatus.Stopped, lAudio.GetPlayerstatus(0))
            lAudio.CloseAudioPlayer(0)
            Assert.Equal(AudioDjStudio.PlayerStatus.None, lAudio.GetPlayerstatus(0))
        End Sub

        <Fact>
        Public Sub PitchTempoAndVolumeReachThePlayer()
            lAudio.InitSoundSystem(1, 0)
            lAudio.SetPitch(0, -3)
            ' 112.5 is exact as a Single, so the equality below needs no tolerance.
            lAudio.SetTempo(0, 112.5)
            lAudio.SetVolume(0, 70)
            Assert.Equal(112.5F, lAudio.GetTempoPercentage(0))
            Assert.Equal({-3, 70}, {lStudio.Players(0).Pitch, lStudio.Players(0).Volume})
        End Sub

        <Fact>
        Public Sub TimingReadsPositionAndDuration()
            lAudio.InitSoundSystem(1, 0)
            lStudio.LoadSound(0, lSound)
            ' The player stays stopped after LoadSound, so 750 holds: mm:ss.fff gives 00:00.750,
            ' and hh:mm:ss without milliseconds drops the fraction to 00:00:00.
            lAudio.SeekAudioPlayer(0, 750)
            Assert.Equal(750, lAudio.GetCurrentPosition(0))
            Assert.Equal("00:00.750", lAudio.GetCurrentPositionString(0, False, True))
            Assert.Equal("00:00:00", lAudio.GetCurrentPositionString(0, True, False))
            Assert.Equal(1000, lAudio.GetSoundDuration(0))
        End Sub

        <Fact>
        Public Sub GetSoundFileDurationReadsTheFile()
            Assert.Equal(1000, lAudio.GetSoundFileDuration(lSound))
        End Sub

        <Fact>
        Public Sub AddVideoWindowsHandsOnTheLabelAtTopLeft()
            Dim lLabel As New Windows.Forms.Label With {.Width = 320, .Height = 240}
            lAudio.AddVideoWindows(1, 7, lLabel)
            Assert.Equal({1, lLabel.Handle, 0, 0, 320, 240}, lStudio.DisplayVideoPlayer.Windows(7))
        End Sub

        <Fact>
        Public Sub LoadVideoPutsTheFileOnThePlayer()
            ' Two players are needed because the video uses index 1; the duration comes from
            ' reading sound.wav.
            lAudio.InitSoundSystem(2, 0)
            Assert.Equal(0, lAudio.LoadVideo(1, lSound))
            Assert.Equal(1000, lStudio.Players(1).Duration)
        End Sub

        <Fact>
        Public Sub VideoPlayerFollowsEachCall()
            lAudio.InitSoundSystem(2, 0)
            lAudio.LoadVideo(1, lSound)
            Assert.Equal(0, lAudio.StartVideoPlayer(1))
            lAudio.PauseVideoPlayer(1)
            ' As with sound, the seek is made while paused so that 400 reads exactly.
            lAudio.SeekVideoPlayer(1, 400)
            Assert.Equal(AudioDjStudio.PlayerStatus.Paused, lStudio.Players(1).Status)
            Assert.Equal(400, lAudio.GetVideoFilePosition(1))
            Assert.Equal(1000, lAudio.GetVideoFileDuration(1))
            lAudio.ResumeVideoPlayer(1)
            Assert.Equal(AudioDjStudio.PlayerStatus.Playing, lStudio.Players(1).Status)
            lAudio.StopVideoPlayer(1)
            Assert.Equal(AudioDjStudio.PlayerStatus.Stopped, lStudio.Players(1).Status)
            lAudio.CloseVideoPlayer(1)
            Assert.Equal(0, lAudio.GetVideoFileDuration(1))
        End Sub

        <Fact>
        Public Sub MonitorsActOnlyOnAChangeAndMonitorOneIsDropped()
            Dim lCount As Integer, lName As String = ""
            lAudio.InitSoundSystem(1, 0)
            lAudio.ActivateMonitor(0, 1)
            ' The second activation of monitor 1 repeats its state and, as the test name says, is
            ' expected to change nothing.
            lAudio.ActivateMonitor(0, 1)
            Assert.True(lStudio.Players(0).Monitors(1))
            ' ManageMonitors reports both monitors and drops monitor 1 from player 0.
            lAudio.ManageMonitors(0, lCount)
            Assert.Equal(2, lCount)
            Assert.False(lStudio.Players(0).Monitors.ContainsKey(1))
            lAudio.ActivateMonitor(0, 0)
            lAudio.DeActivateMonitor(0, 0)
            lAudio.DeActivateMonitor(0, 0)
            Assert.False(lStudio.Players(0).Monitors(0))
            Assert.Equal(4, lStudio.DisplayVideoPlayer.Activations)
            lAudio.SelectMonitors(1, lName)
            ' Index 1 names the second monitor given to NewStudio.
            Assert.Equal("Monitor 1", lName)
        End Sub
    End Class
End Namespace
