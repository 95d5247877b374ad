''' <summary>
''' Holds one program-wide instance, typed only as Object, shared through this module.
''' </summary>
Module GlobalVariables
    Public AudioDjStudio1 As Object = New Object()
End Module
