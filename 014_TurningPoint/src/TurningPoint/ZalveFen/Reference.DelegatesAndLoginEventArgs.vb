Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' Completion delegates of the VPService client's Async calls and the Login completion arguments.
Namespace TurningPoint.ZalveFen

    Public Delegate Sub GetAssessmentsCompletedEventHandler(ByVal sender As Object, ByVal e As GetAssessmentsCompletedEventArgs)

    Public Delegate Sub GetAssessmentsTestUploadCompletedEventHandler(ByVal sender As Object, ByVal e As GetAssessmentsTestUploadCompletedEventArgs)

    Public Delegate Sub GetAuthenticationKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GetAuthenticationKeyCompletedEventArgs)

    Public Delegate Sub GetContentAreaCompletedEventHandler(ByVal sender As Object, ByVal e As GetContentAreaCompletedEventArgs)

    Public Delegate Sub GetTermCompletedEventHandler(ByVal sender As Object, ByVal e As GetTermCompletedEventArgs)

    Public Class LoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    Public Delegate Sub LoginCompletedEventHandler(ByVal sender As Object, ByVal e As LoginCompletedEventArgs)

    Public Delegate Sub UploadSessionCompletedEventHandler(ByVal sender As Object, ByVal e As UploadSessionCompletedEventArgs)

    Public Delegate Sub UploadTestDataCompletedEventHandler(ByVal sender As Object, ByVal e As UploadTestDataCompletedEventArgs)

End Namespace
