''' <summary>
''' Wraps a late-bound audio and video player component kept in a shared global, exposing device
''' listing, per-player audio transport and video window and fullscreen monitor control.
''' CreateAudioDJObject stores the component in GlobalVariables, and every other member calls
''' through that shared reference, so it must run first. Players are addressed by a Short index, and
''' InitSoundSystem creates players numbered 0 to pNoOfPlayers - 1. Most members pass straight
''' through and let exceptions reach the caller; only the device and setup methods and LoadVideo
''' catch failures, returning False, 0 or -20.
''' </summary>
Public Class AudioCommon
    Private lCmdObj As CmdObj = New CmdObj()

    ''' <summary>
    ''' Takes Object so any component instance can be stored late-bound; returns True once the
    ''' shared reference is assigned.
    ''' </summary>
    Public Function CreateAudioDJObject(pAudioDJStudio As Object) As Boolean
        Try
            GlobalVariables.AudioDjStudio1 = pAudioDJStudio
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the count the component reports, or 0 if the query throws, so a caller cannot tell
    ''' zero devices from a failed query.
    ''' </summary>
    Public Function CheckOutPutDevice() As Integer
        Try
            Dim nTotalOutPutDevices As Integer = AudioDjStudio1.GetOutputDevicesCount

            If nTotalOutPutDevices = 0 Then
                Return nTotalOutPutDevices
            End If
            Return nTotalOutPutDevices
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' On an exception the Function reaches End Function without a Return, so VB gives the Boolean
    ''' default False; pDriverType is only read here.
    ''' </summary>
    Public Function InitDriveType(ByRef pDriverType As Integer) As Boolean
        Try
            AudioDjStudio1.InitDriversType(pDriverType)
            Return True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Switches the driver type to 3 before asking for the ASIO count; on failure pNoOfASIODevices
    ''' keeps its incoming value and the result is the default False.
    ''' </summary>
    Public Function GetASIODriverInfo(ByRef pNoOfASIODevices As Short) As Boolean
        Try
            AudioDjStudio1.InitDriversType(3)
            pNoOfASIODevices = AudioDjStudio1.ASIO.DeviceGetCount()
            Return True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Appends to the caller's InputOutPutDevicesList without clearing it, so repeated calls add
    ''' duplicates. The first pass adds one entry per output device with only DirectOutPutDevices
    ''' set. The second pass adds one entry per ASIO device with only InputDrivers set. If anything
    ''' throws, it returns False and leaves the entries already added.
    ''' </summary>
    Public Function GetAllInputOutPutDevicesInfo(ByRef lobjAudioCommonObjects As CmdObj) As Boolean
        Try
            Dim nTotalOutPutDevices As Integer
            Dim i As Short
            ' Code for all  devices including Direct Sound and ASIO (Input and Output)
            nTotalOutPutDevices = AudioDjStudio1.GetOutputDevicesCount
            ' Get ‘Directdsound’ devices
            For i = 0 To nTotalOutPutDevices - 1 Step 1
                Dim lInputOutPutDevices As New CmdObj.InputOutPutDevices
                Dim nTotalSpeakers As Short = AudioDjStudio1.GetOutputSpeakersCount(i)
                Dim strDriverType As String

                ' For example, a device with driver type 1 gets "[ASIO] " and any other type gets
                ' "[DS] ". A device "Speakers" with 2 speakers becomes "[DS] Speakers (2 speakers
                ' available)".
                If AudioDjStudio1.GetOutputDeviceDriverType(i) = 1 Then
                    strDriverType = "[ASIO] "
                Else
                    strDriverType = "[DS] "
                End If

                lInputOutPutDevices.DirectOutPutDevices = strDriverType & AudioDjStudio1.GetOutputDeviceDesc(i) & " (" & nTotalSpeakers.ToString & " speakers available)"
                lobjAudioCommonObjects.InputOutPutDevicesList.Add(lInputOutPutDevices)
            Next
            ' Reuses the loop variable i from the output pass for the ASIO pass.
            Dim nTotalDrivers As Short = AudioDjStudio1.ASIO.DeviceGetCount()
            ' Check for ‘ASIO’ devices and if not found the init the default ASIO device

            If nTotalDrivers = 0 Then
                ' With no ASIO devices, the sound system is initialised with fixed arguments and
                ' no ASIO entries are added.
                AudioDjStudio1.InitSoundSystem(1, 0, 0, 0, 0)
            Else
                For i = 0 To nTotalDrivers - 1 Step 1
                    Dim lInputOutPutDevices As New CmdObj.InputOutPutDevices

                    lInputOutPutDevices.InputDrivers = AudioDjStudio1.ASIO.DeviceGetDesc(i)
                    ' Each ASIO device is started as it is listed, so this method changes device
                    ' state as well as reading it.
                    AudioDjStudio1.ASIO.DeviceStart(i, 0, 0, 0)
                    lobjAudioCommonObjects.InputOutPutDevicesList.Add(lInputOutPutDevices)
                Next
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the players, then enables normalisation on each index. For example, 4 players gives
    ''' indexes 0, 1, 2 and 3; with 0 players the loop does not run.
    ''' </summary>
    Public Sub InitSoundSystem(pNoOfPlayers As Short, pDeviceIndex As Integer)
        AudioDjStudio1.InitSoundSystemEx(pNoOfPlayers, pDeviceIndex, 0, 0, 0, -1)
        For i As Integer = 0 To pNoOfPlayers - 1 Step 1
            AudioDjStudio1.NormalizationEnable(i, True, 50, 100, 100)
        Next
    End Sub

    ''' <summary>
    ''' Transport wrappers such as this one pass the index straight to the component and catch
    ''' nothing.
    ''' </summary>
    Public Sub StartAudioPlayer(pPlayerIndex As Short)
        AudioDjStudio1.PlaySound(pPlayerIndex)
    End Sub

    Public Sub StopAudioPlayer(pPlayerIndex As Short)
        AudioDjStudio1.StopSound(pPlayerIndex)
    End Sub

    Public Sub PauseAudioPlayer(pPlayerIndex As Short)
        AudioDjStudio1.PauseSound(pPlayerIndex)
    End Sub

    Public Sub CloseAudioPlayer(pPlayerIndex As Short)
        AudioDjStudio1.CloseSound(pPlayerIndex)
    End Sub

    Public Sub SeekAudioPlayer(pPlayerIndex As Short, nPosition As Integer)
        AudioDjStudio1.SeekSound(pPlayerIndex, nPosition)
    End Sub

    Public Sub ResumeAudioPlayer(pPlayerIndex As Short)
        AudioDjStudio1.ResumeSound(pPlayerIndex)
    End Sub

    Public Sub SetPitch(pPlayerIndex As Short, pPitch As Short)
        AudioDjStudio1.SetPitch(pPlayerIndex, pPitch)
    End Sub

    Public Sub SetTempo(pPlayerIndex As Short, pTempoPerc As Single)
        AudioDjStudio1.SetTempoPerc(pPlayerIndex, pTempoPerc)
    End Sub

    Public Sub SetVolume(pPlayerIndex As Short, pVolumeValue As Short)
        ' The third argument is always 0 here, so only the player and volume vary.
        AudioDjStudio1.StreamVolumeSet(pPlayerIndex, pVolumeValue, 0)
    End Sub

    Public Function GetPlayerstatus(pPlayerIndex As Short) As Integer
        Return AudioDjStudio1.GetPlayerStatus(pPlayerIndex)
    End Function

    Public Function GetCurrentPosition(pPlayerIndex As Short) As Integer
        Return AudioDjStudio1.GetCurrentPos(pPlayerIndex)
    End Function

    Public Function GetSoundFileDuration(pSongFileFullName As String) As Integer
        Return AudioDjStudio1.GetSoundFileDuration(pSongFileFullName)
    End Function

    Public Function GetSoundDuration(pPlayerIndex As Short) As Integer
        Return AudioDjStudio1.GetSoundDuration(pPlayerIndex)
    End Function

    Public Function GetCurrentPositionString(pPlayerIndex As Short, pShowHours As Boolean, pShowMs As Boolean) As String
        Return AudioDjStudio1.GetCurrentPosString(pPlayerIndex, pShowHours, pShowMs)
    End Function

    Public Function GetTempoPercentage(pPlayerIndex As Short) As Single
        Return AudioDjStudio1.GetTempoPerc(pPlayerIndex)
    End Function

    Public Sub AddVideoWindows(pPlayerIndex As Short, pWindowUniqueID As Integer, pLableWindow As Object)
        ' pLableWindow is late-bound and must expose Handle, Width and Height; the video area
        ' starts at 0,0 and takes the control's full size.
        AudioDjStudio1.DisplayVideoPlayer.VideoWindowAdd(pPlayerIndex, pWindowUniqueID, pLableWindow.Handle, 0, 0, pLableWindow.Width, pLableWindow.Height)
    End Sub

    Public Function LoadVideo(pPlayerIndex As Short, pSongFileFullName As String) As Integer
        Try
            ' Returns the component's result, but on an exception it shows a message box and
            ' returns -20, so callers get a number either way.
            Return AudioDjStudio1.DisplayVideoPlayer.LoadForTempoChange(pPlayerIndex, pSongFileFullName)
        Catch ex As Exception
            LoadVideo = -20
            MsgBox(ex.Message)
        End Try
    End Function

    Public Sub ManageMonitors(pPlayerIndex As Short, ByRef pTotalMonitors As Integer)
        ' Monitor 1 is deactivated if active before it is removed; the remaining count is then
        ' written to pTotalMonitors.
        If (AudioDjStudio1.DisplayVideoPlayer.FullscreenMonitorIsActivated(pPlayerIndex, 1)) Then
            AudioDjStudio1.DisplayVideoPlayer.FullscreenMonitorActivate(pPlayerIndex, 1, False)
        End If

        AudioDjStudio1.DisplayVideoPlayer.FullscreenMonitorRemove(pPlayerIndex, 1)
        AudioDjStudio1.DisplayVideoPlayer.FullscreenMonitorCountGet(pTotalMonitors)
    End Sub

    Public Sub SelectMonitors(pMonitorIndex As Integer, ByRef pMonitorName As String)
        ' Writes the monitor's name into the ByRef argument instead of returning it.
        pMonitorName = AudioDjStudio1.DisplayVideoPlayer.FullscreenMonitorNameGet(pMonitorIndex)
    End Sub

    Public Sub ActivateMonitor(pPlayerIndex As Short, pMonitorIndex As Integer)
        ' Checks the current state first so that a repeated call does not activate an active
        ' monitor again; DeActivateMonitor mirrors this.
        If (Not AudioDjStudio1.DisplayVideoPlayer.FullscreenMonitorIsActivated(pPlayerIndex, pMonitorIndex)) Then
            AudioDjStudio1.DisplayVideoPlayer.FullscreenMonitorActivate(pPlayerIndex, pMonitorIndex, True)
        End If
    End Sub

    Public Sub DeActivateMonitor(pPlayerIndex As Short, pMonitorIndex As Integer)
        If (AudioDjStudio1.DisplayVideoPlayer.FullscreenMonitorIsActivated(pPlayerIndex, pMonitorIndex)) Then
            AudioDjStudio1.DisplayVideoPlayer.FullscreenMonitorActivate(pPlayerIndex, pMonitorIndex, False)
        End If
    End Sub

    Public Function StartVideoPlayer(ByVal pPlayerIndex As Short) As Integer
        ' Unlike StartAudioPlayer, passes the component's return value back to the caller.
        Return AudioDjStudio1.DisplayVideoPlayer.Play(pPlayerIndex)
    End Function

    Public Sub PauseVideoPlayer(pPlayerIndex As Short)
        AudioDjStudio1.DisplayVideoPlayer.Pause(pPlayerIndex)
    End Sub

    Public Sub StopVideoPlayer(pPlayerIndex As Short)
        AudioDjStudio1.DisplayVideoPlayer.Stop(pPlayerIndex)
    End Sub

    Public Sub CloseVideoPlayer(pPlayerIndex As Short)
        AudioDjStudio1.DisplayVideoPlayer.Close(pPlayerIndex)
    End Sub

    Public Sub ResumeVideoPlayer(pPlayerIndex As Short)
        AudioDjStudio1.DisplayVideoPlayer.Resume(pPlayerIndex)
    End Sub

    Public Sub SeekVideoPlayer(pPlayerIndex As Short, nPosition As Integer)
        AudioDjStudio1.DisplayVideoPlayer.Seek(pPlayerIndex, nPosition)
    End Sub

    Public Function GetVideoFileDuration(pPlayerIndex As Short) As Integer
        ' Duration and position are read per player index, unlike GetSoundFileDuration, which
        ' takes a file path.
        Return AudioDjStudio1.DisplayVideoPlayer.GetDuration(pPlayerIndex)
    End Function

    Public Function GetVideoFilePosition(pPlayerIndex As Short) As Integer
        Return AudioDjStudio1.DisplayVideoPlayer.GetPosition(pPlayerIndex)
    End Function

End Class
