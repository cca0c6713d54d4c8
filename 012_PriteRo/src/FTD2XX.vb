''' <summary>
''' The calls of the FTDI chip's driver (FTD2XX.dll) that list the serial receivers.
''' FT_ListDevices with FT_LIST_NUMBER_ONLY (&amp;H80000000) gives the number of devices, with
''' FT_LIST_BY_INDEX Or FT_OPEN_BY_DESCRIPTION (&amp;H40000002) the description of device arg1.
''' </summary>
Public Module FTD2XX
    Public FT_Status As Integer

    Public Declare Function FT_GetNumberOfDevices Lib "FTD2XX.dll" Alias "FT_ListDevices" (ByRef arg1 As Integer, ByVal arg2 As String, ByVal dwFlags As Integer) As Integer
    Public Declare Function FT_GetDeviceString Lib "FTD2XX.dll" Alias "FT_ListDevices" (ByVal arg1 As Integer, ByVal arg2 As String, ByVal dwFlags As Integer) As Integer
End Module
