Imports System.CodeDom.Compiler

Namespace TurningPoint.TPUpdater

    '''<remarks/>
    <GeneratedCode("System.Web.Services", "2.0.50727.4016")> _
    Public Delegate Sub CallRequestUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As CallRequestUpdateCompletedEventArgs)

    '''<remarks/>
    <GeneratedCode("System.Web.Services", "2.0.50727.4016")> _
    Public Delegate Sub VersionNotesCompletedEventHandler(ByVal sender As Object, ByVal e As VersionNotesCompletedEventArgs)

End Namespace
