Option Strict Off
Option Explicit On

Imports System
Imports System.Xml.Serialization

Namespace TurningPoint.LMS.Services.Blackboard
    
    '''<remarks/>
    <GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub exportGradesCompletedEventHandler(ByVal sender As Object, ByVal e As exportGradesCompletedEventArgs)
    
    '''<remarks/>
    <GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub getCourseListCompletedEventHandler(ByVal sender As Object, ByVal e As getCourseListCompletedEventArgs)
    
    '''<remarks/>
    <GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub getInstitutionsListCompletedEventHandler(ByVal sender As Object, ByVal e As getInstitutionsListCompletedEventArgs)
    
    '''<remarks/>
    <GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub importParticipantListCompletedEventHandler(ByVal sender As Object, ByVal e As importParticipantListCompletedEventArgs)
    
    '''<remarks/>
    <GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub validateUserCompletedEventHandler(ByVal sender As Object, ByVal e As validateUserCompletedEventArgs)
    
End Namespace
