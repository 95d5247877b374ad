''' <summary>
''' A stand-in for the caller's playback component, written from AudioCommon's calls alone. It
''' plays and shows nothing and has no device of its own: its devices, ASIO drivers and monitors
''' are the ones its creator passes, and what it is told stays readable on it.
''' </summary>
Public Class AudioDjStudio
    Public Enum PlayerStatus
        None
        Stopped
        Playing
        Paused
    End Enum

    Public Class Player
        Public Status As PlayerStatus, Device, Duration As Integer, Tempo As Single, Pitch, Volume As Short
        Public Normalization As Boolean
        ' Monitor index and whether it is activated for this player.
        Public Monitors As New Dictionary(Of Integer, Boolean)
        Private lPosition As Integer, lSince As DateTime

        ' In ms; it runs on while playing, up to the duration.
        Public Property Position As Integer
            Get
                If Status <> PlayerStatus.Playing Then Return lPosition
                Return Math.Min(Duration, lPosition + CInt((DateTime.Now - lSince).TotalMilliseconds))
            End Get
            Set(pValue As Integer)
                lPosition = Math.Min(Duration, pValue)
                lSince = DateTime.Now
            End Set
        End Property

        Public Sub SetStatus(pStatus As PlayerStatus)
            Position = Position
            Status = pStatus
        End Sub
    End Class

    Public Class AsioDrivers
        Public Drivers As String(), Started As New List(Of Integer)

        Public Function DeviceGetCount() As Short
            Return Drivers.Length
        End Function

        Public Function DeviceGetDesc(pIndex As Integer) As String
            Return Drivers(pIndex)
        End Function

        Public Sub DeviceStart(pIndex As Integer, pA As Integer, pB As Integer, pC As Integer)
            Started.Add(pIndex)
        End Sub
    End Class

    ' Video output on the same players as the sound.
    Public Class VideoPlayer
        ' Each window's player, handle, x, y, width and height, by its id.
        Public Windows As New Dictionary(Of Integer, Object()), Activations As Integer
        Private lStudio As AudioDjStudio

        Public Sub New(pStudio As AudioDjStudio)
            lStudio = pStudio
        End Sub

        Public Sub VideoWindowAdd(pPlayer As Integer, pId As Integer, pHandle As IntPtr, pX As Integer, pY As Integer, pWidth As Integer, pHeight As Integer)
            Windows(pId) = {pPlayer, pHandle, pX, pY, pWidth, pHeight}
        End Sub

        Public Function LoadForTempoChange(pPlayer As Integer, pPath As String) As Integer
            lStudio.LoadSound(pPlayer, pPath)
            Return 0
        End Function

        Public Function Play(pPlayer As Integer) As Integer
            lStudio.PlaySound(pPlayer)
            Return 0
        End Function

        Public Sub Pause(pPlayer As Integer)
            lStudio.PauseSound(pPlayer)
        End Sub

        Public Sub [Resume](pPlayer As Integer)
            lStudio.ResumeSound(pPlayer)
        End Sub

        Public Sub [Stop](pPlayer As Integer)
            lStudio.StopSound(pPlayer)
        End Sub

        Public Sub Close(pPlayer As Integer)
            lStudio.CloseSound(pPlayer)
        End Sub

        Public Sub Seek(pPlayer As Integer, pPosition As Integer)
            lStudio.SeekSound(pPlayer, pPosition)
        End Sub

        Public Function GetDuration(pPlayer As Integer) As Integer
            Return lStudio.GetSoundDuration(pPlayer)
        End Function

        Public Function GetPosition(pPlayer As Integer) As Integer
            Return lStudio.GetCurrentPos(pPlayer)
        End Function

        Public Sub FullscreenMonitorCountGet(ByRef pCount As Integer)
            pCount = lStudio.MonitorNames.Length
        End Sub

        Public Function FullscreenMonitorNameGet(pMonitor As Integer) As String
            Return lStudio.MonitorNames(pMonitor)
        End Function

        Public Function FullscreenMonitorIsActivated(pPlayer As Integer, pMonitor As Integer) As Boolean
            Dim lActive As Boolean
            Return lStudio.Players(pPlayer).Monitors.TryGetValue(pMonitor, lActive) AndAlso lActive
        End Function

        Public Sub FullscreenMonitorActivate(pPlayer As Integer, pMonitor As Integer, pActivate As Boolean)
            lStudio.Players(pPlayer).Monitors(pMonitor) = pActivate
            Activations += 1
        End Sub

        Public Sub FullscreenMonitorRemove(pPlayer As Integer, pMonitor As Integer)
            lStudio.Players(pPlayer).Monitors.Remove(pMonitor)
        End Sub
    End Class

    Public OutputDevices As (Desc As String, Speakers As Short, DriverType As Integer)(), MonitorNames As String(), DriverType As Integer
    Public ASIO As New AsioDrivers(), DisplayVideoPlayer As VideoPlayer, Players As New List(Of Player)

    Public Sub New(pOutputDevices As (String, Short, Integer)(), pAsioDrivers As String(), pMonitorNames As String())
        OutputDevices = pOutputDevices
        ASIO.Drivers = pAsioDrivers
        MonitorNames = pMonitorNames
        DisplayVideoPlayer = New VideoPlayer(Me)
    End Sub

    Public Function GetOutputDevicesCount() As Integer
        Return OutputDevices.Length
    End Function

    Public Function GetOutputSpeakersCount(pDevice As Integer) As Short
        Return OutputDevices(pDevice).Speakers
    End Function

    Public Function GetOutputDeviceDriverType(pDevice As Integer) As Integer
        Return OutputDevices(pDevice).DriverType
    End Function

    Public Function GetOutputDeviceDesc(pDevice As Integer) As String
        Return OutputDevices(pDevice).Desc
    End Function

    Public Sub InitDriversType(pDriverType As Integer)
        DriverType = pDriverType
    End Sub

    Public Sub InitSoundSystem(pPlayers As Integer, pDevice As Integer, pA As Integer, pB As Integer, pC As Integer)
        Players.Clear()
        For i As Integer = 1 To pPlayers
            Players.Add(New Player With {.Device = pDevice, .Tempo = 100})
        Next
    End Sub

    Public Sub InitSoundSystemEx(pPlayers As Integer, pDevice As Integer, pA As Integer, pB As Integer, pC As Integer, pD As Integer)
        InitSoundSystem(pPlayers, pDevice, pA, pB, pC)
    End Sub

    Public Sub NormalizationEnable(pPlayer As Integer, pEnable As Boolean, pA As Integer, pB As Integer, pC As Integer)
        Players(pPlayer).Normalization = pEnable
    End Sub

    ' Puts a sound file on a player, stopped at 0: the part that AudioCommon leaves to its caller.
    Public Sub LoadSound(pPlayer As Integer, pPath As String)
        Players(pPlayer).Duration = GetSoundFileDuration(pPath)
        Players(pPlayer).Status = PlayerStatus.Stopped
        Players(pPlayer).Position = 0
    End Sub

    Public Sub PlaySound(pPlayer As Integer)
        Players(pPlayer).SetStatus(PlayerStatus.Playing)
    End Sub

    Public Sub PauseSound(pPlayer As Integer)
        Players(pPlayer).SetStatus(PlayerStatus.Paused)
    End Sub

    Public Sub ResumeSound(pPlayer As Integer)
        Players(pPlayer).SetStatus(PlayerStatus.Playing)
    End Sub

    Public Sub StopSound(pPlayer As Integer)
        Players(pPlayer).SetStatus(PlayerStatus.Stopped)
        Players(pPlayer).Position = 0
    End Sub

    Public Sub CloseSound(pPlayer As Integer)
        StopSound(pPlayer)
        Players(pPlayer).Status = PlayerStatus.None
        Players(pPlayer).Duration = 0
    End Sub

    Public Sub SeekSound(pPlayer As Integer, pPosition As Integer)
        Players(pPlayer).Position = pPosition
    End Sub

    Public Sub SetPitch(pPlayer As Integer, pPitch As Short)
        Players(pPlayer).Pitch = pPitch
    End Sub

    Public Sub SetTempoPerc(pPlayer As Integer, pTempo As Single)
        Players(pPlayer).Tempo = pTempo
    End Sub

    Public Sub StreamVolumeSet(pPlayer As Integer, pVolume As Short, pScale As Integer)
        Players(pPlayer).Volume = pVolume
    End Sub

    Public Function GetPlayerStatus(pPlayer As Integer) As Integer
        Return Players(pPlayer).Status
    End Function

    Public Function GetCurrentPos(pPlayer As Integer) As Integer
        Return Players(pPlayer).Position
    End Function

    Public Function GetCurrentPosString(pPlayer As Integer, pShowHours As Boolean, pShowMs As Boolean) As String
        Dim lFormat As String = If(pShowHours, "hh\:mm\:ss", "mm\:ss")
        If pShowMs Then lFormat &= "\.fff"
        Return TimeSpan.FromMilliseconds(Players(pPlayer).Position).ToString(lFormat)
    End Function

    Public Function GetSoundDuration(pPlayer As Integer) As Integer
        Return Players(pPlayer).Duration
    End Function

    Public Function GetTempoPerc(pPlayer As Integer) As Single
        Return Players(pPlayer).Tempo
    End Function

    ' Read from the file itself; a missing or unreadable file throws.
    Public Function GetSoundFileDuration(pPath As String) As Integer
        Return CInt(TagLib.File.Create(pPath).Properties.Duration.TotalMilliseconds)
    End Function
End Class
