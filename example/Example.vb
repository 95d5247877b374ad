''' <summary>
''' A caller's part: hands the playback component (here the stand-in) to AudioCommon and runs
''' each job once. Arguments: a sound file, then a video file.
''' </summary>
Module Example
    Sub Main(pArgs As String())
        Dim lStudio As New AudioDjStudio({("Speakers", 2S, 0), ("Studio out", 8S, 1)}, {"ASIO card"}, {"Monitor 0", "Monitor 1"})
        Dim lAudio As New AudioCommon.AudioCommon()
        Dim lDriverType As Integer = 1, lAsioCount As Short, lDevices As New AudioCommon.CmdObj()

        Console.WriteLine("CreateAudioDJObject: " & lAudio.CreateAudioDJObject(lStudio))
        Console.WriteLine("CheckOutPutDevice: " & lAudio.CheckOutPutDevice())
        Console.WriteLine("InitDriveType: " & lAudio.InitDriveType(lDriverType))
        Console.WriteLine("GetASIODriverInfo: " & lAudio.GetASIODriverInfo(lAsioCount) & ", " & lAsioCount & " ASIO")
        Console.WriteLine("GetAllInputOutPutDevicesInfo: " & lAudio.GetAllInputOutPutDevicesInfo(lDevices))
        ' Output-device entries carry a label in DirectOutPutDevices, while ASIO driver entries
        ' leave it Nothing, so If falls back to the driver name.
        For Each lDevice In lDevices.InputOutPutDevicesList
            Console.WriteLine("  " & If(lDevice.DirectOutPutDevices, "[input] " & lDevice.InputDrivers))
        Next
        ' Players must exist before LoadSound indexes Players(0), and with an ASIO driver present
        ' the device query above sets none up; player 1 is kept for the video part.
        lAudio.InitSoundSystem(2, 0)

        lStudio.LoadSound(0, pArgs(0))
        lAudio.StartAudioPlayer(0)
        Threading.Thread.Sleep(300)
        lAudio.PauseAudioPlayer(0)
        Console.WriteLine("Sound paused at " & lAudio.GetCurrentPosition(0) & " ms, status " & lAudio.GetPlayerstatus(0))
        ' Positions are capped at the duration, so a file shorter than 1500 ms reports its end
        ' here.
        lAudio.SeekAudioPlayer(0, 1500)
        lAudio.ResumeAudioPlayer(0)
        Console.WriteLine("Sought to " & lAudio.GetCurrentPositionString(0, True, True) & " of " & lAudio.GetSoundDuration(0) & " ms; file: " & lAudio.GetSoundFileDuration(pArgs(0)) & " ms")
        lAudio.SetTempo(0, 110)
        lAudio.SetPitch(0, 2)
        lAudio.SetVolume(0, 80)
        Console.WriteLine("Tempo " & lAudio.GetTempoPercentage(0) & "%, pitch " & lStudio.Players(0).Pitch & ", volume " & lStudio.Players(0).Volume)
        lAudio.StopAudioPlayer(0)
        lAudio.CloseAudioPlayer(0)

        lAudio.AddVideoWindows(1, 1, New Windows.Forms.Label With {.Width = 320, .Height = 240})
        Console.WriteLine("LoadVideo: " & lAudio.LoadVideo(1, pArgs(1)))
        Console.WriteLine("StartVideoPlayer: " & lAudio.StartVideoPlayer(1))
        lAudio.PauseVideoPlayer(1)
        lAudio.SeekVideoPlayer(1, 1000)
        lAudio.ResumeVideoPlayer(1)
        Console.WriteLine("Video at " & lAudio.GetVideoFilePosition(1) & " of " & lAudio.GetVideoFileDuration(1) & " ms")
        lAudio.StopVideoPlayer(1)
        lAudio.CloseVideoPlayer(1)

        Dim lMonitors As Integer, lName As String = ""
        lAudio.ActivateMonitor(1, 0)
        lAudio.DeActivateMonitor(1, 0)
        ' ManageMonitors fills lMonitors with the monitor count, 2 here, so the next call names
        ' the last one, Monitor 1.
        lAudio.ManageMonitors(1, lMonitors)
        lAudio.SelectMonitors(lMonitors - 1, lName)
        Console.WriteLine("Monitors: " & lMonitors & ", last: " & lName)
    End Sub
End Module
