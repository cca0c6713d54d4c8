' Reports whether the set of attached receiver devices has changed since the previous call. It
' queries WMI for all Plug and Play entities and keeps those whose DeviceID starts with one of
' several fixed prefixes. A module-level list persists between calls. Each call clears every
' entry's seen flag, marks the IDs it finds, adds new IDs, then removes IDs that stayed unmarked.
' The function returns True when an ID was added or removed, or when the scan throws.
Option Explicit On
Option Strict On

#Region "Using References"
Imports System.Management
Imports System.Collections.Generic
#End Region

Namespace TurningPoint
Public Module ReceiverDetection
    ''' <summary>
    ''' Maps each device ID to whether the current scan saw it; because it outlives each call, every
    ''' call is compared against the previous one.
    ''' </summary>
    Private oDevices As New SortedList(Of String, Boolean)
    Public Function DevicesChanged() As Boolean
        Dim oSearch As New Management.ManagementObjectSearcher
        Dim instance As Management.ManagementObject
        Dim query As Management.ObjectQuery = Nothing
        Dim deviceID As String
        Dim mc As Management.ManagementObjectCollection = Nothing
        DevicesChanged = False 'Assume no change

        ' Clearing all flags first is what lets the removal pass below find IDs that are absent
        ' from this scan.
        For i As Integer = 0 To oDevices.Keys.Count - 1
            oDevices(oDevices.Keys(i)) = False
        Next

        ' Any exception thrown during the query or the scan makes the function return True.
        Try
            'Get the devices already found
            query = New Management.WqlObjectQuery("Select * FROM Win32_PnPEntity")
            oSearch.Query = query
            oSearch.Get()
            mc = oSearch.Get
            For Each instance In mc
                ' Each branch accepts a device only when its DeviceID starts with one of the fixed
                ' prefixes.
                If CStr(instance.Properties("DeviceID").Value).StartsWith("USB\VID_0403&PID_DB12") Then
                    deviceID = instance.Properties("DeviceID").Value.ToString
                ElseIf CStr(instance.Properties("DeviceID").Value).StartsWith("HID\VID_04D8&PID_FEAF") Then
                    deviceID = instance.Properties("DeviceID").Value.ToString
                ElseIf CStr(instance.Properties("DeviceID").Value).StartsWith("HID\VID_04D8&PID_FF2A") Then
                    deviceID = instance.Properties("DeviceID").Value.ToString
                ElseIf CStr(instance.Properties("DeviceID").Value).StartsWith("HID\VID_2047&PID_FFBF") Then
                    deviceID = instance.Properties("DeviceID").Value.ToString
                ElseIf CStr(instance.Properties("DeviceID").Value).StartsWith("HID\VID_2047&PID_FFBE") Then
                    deviceID = instance.Properties("DeviceID").Value.ToString
                ElseIf CStr(instance.Properties("DeviceID").Value).StartsWith("HID\VID_2798&PID_0002") Then
                    deviceID = instance.Properties("DeviceID").Value.ToString
                ElseIf CStr(instance.Properties("DeviceID").Value).StartsWith("HID\VID_2798&PID_0001") Then
                    deviceID = instance.Properties("DeviceID").Value.ToString
                    ' For this prefix the Caption must also start with the fixed text; a missing
                    ' Caption or a failed read clears the ID, so the device is ignored.
                    Try
                        If CStr(instance.Properties("Caption").Value).StartsWith("SelreTec") Then
                            deviceID = instance.Properties("DeviceID").Value.ToString
                        Else
                            deviceID = ""
                        End If
                    Catch
                        deviceID = ""
                    End Try
                End If

                If deviceID <> "" Then
                    ' A known ID is only marked as seen, while a new ID is added and counts as a
                    ' change.
                    If oDevices.ContainsKey(deviceID) Then
                        oDevices(deviceID) = True
                    Else
                        oDevices.Add(deviceID, True)
                        DevicesChanged = True
                    End If
                End If
            Next

            'Check if any devices have been removed
            Dim iDevice As Integer
            iDevice = 0
            ' The index advances only when nothing is removed, because Remove shifts later keys
            ' down. Example: with keys A=False and B=True, A is removed at index 0 and B moves to
            ' index 0. B is then checked and kept, the index becomes 1, and the loop ends.
            Do Until iDevice >= oDevices.Count
                If oDevices(oDevices.Keys(iDevice)) = False Then
                    DevicesChanged = True
                    oDevices.Remove(oDevices.Keys(iDevice))
                Else
                    iDevice += 1
                End If
            Loop
        Catch ex As Exception
            'In the cases of errors just say we have changed
            DevicesChanged = True
        End Try
    End Function

End Module
End Namespace
