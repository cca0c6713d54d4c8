Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' The completion delegate of the registration service client's Async call.
Namespace TurningPoint.D2LDeviceWS

    Public Delegate Sub getRegisteredDevicesForCourseCompletedEventHandler(ByVal sender As Object, ByVal e As getRegisteredDevicesForCourseCompletedEventArgs)

End Namespace
