''' <summary>
''' Keeps one public list per instance, each entry grouping three strings for input drivers and
''' output devices or channels.
''' </summary>
Public Class CmdObj
    Public Class InputOutPutDevices
        Public Property InputDrivers As String
        Public Property DirectOutPutDevices As String
        Public Property ASIOOutPutChannels As String
    End Class

    Public InputOutPutDevicesList As List(Of InputOutPutDevices) = New List(Of InputOutPutDevices)

End Class
