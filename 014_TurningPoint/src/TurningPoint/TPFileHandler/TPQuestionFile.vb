' Lets the user pick a question file and turns it into a TPSession, or saves a question XML
' document through TPSingleFile. Names ending in ".tpz" are handed to
' TPSessionFile.SilentOpenSession, and any other name is parsed as XML and passed to
' TPSession.LoadQuestionList. OpenFile returns Nothing for a cancelled dialog and for a failed
' load, so bCancel records which of the two happened.
Imports System.Xml
Imports TurningPoint.TPSessionLibrary
Namespace TurningPoint.TPFileHandler
Public Class TPQuestionFile
    Inherits TPFile
    ''' <summary>
    ''' Written only by OpenFile: True after a cancelled dialog and False once a file has been
    ''' chosen, even if loading that file then fails.
    ''' </summary>
    Public bCancel As Boolean = False

#Region "Variables"
    Private sWorkingDirectory As String
#End Region

#Region "Structures"
    Private _IsSessionFile As Boolean
    Public ReadOnly Property IsSessionFile()
        Get
            Return Me._IsSessionFile
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New()
        sWorkingDirectory = MyBase.m_sWorkingDirectory
    End Sub
#End Region

#Region "GET functions"

#End Region

    Public Function OpenFile() As TPSessionLibrary.TPSession

        Dim Dialog As New OpenFileDialog
        Dim oDoc As New XmlDocument
        Dialog.InitialDirectory = MyBase.m_sSessionsDirectory
        Dialog.Filter = DISPLAYTEXT("TPQuestionFiles") & " " & "(*.tpq;*tpz)|*.tpq;*.tpz"

        If Dialog.ShowDialog() <> DialogResult.Cancel Then
            bCancel = False
            ' The extension test ignores case, so any name not ending in ".tpz" is
            ' parsed as plain XML.
            If Dialog.FileName.EndsWith(".tpz", System.StringComparison.OrdinalIgnoreCase) Then
                Dim SessionFileOpen As New TPSessionFile
                If SessionFileOpen IsNot Nothing Then
                    ' Passing False makes TPSessionFile unpack into its "TPTemp" folder rather
                    ' than "Current Session", so opening a question archive does not wipe the
                    ' current session's folder.
                    Return SessionFileOpen.SilentOpenSession(Dialog.FileName, False)
                Else
                    Return Nothing
                End If
            Else
                Try
                    ' Without a resolver, the load does not fetch external DTDs or entities that
                    ' the chosen file refers to.
                    oDoc.XmlResolver = Nothing
                    oDoc.Load(Dialog.FileName)
                    Return TurningPoint.TPSessionLibrary.TPSession.LoadQuestionList(oDoc, Nothing)
                Catch ex As Exception
                    ' Any read or parse error is reported only as Nothing, with bCancel left
                    ' False.
                    Return Nothing
                End Try
            End If
        Else
            bCancel = True
            Return Nothing
        End If
    End Function

    Public Function SaveFile(ByVal oDoc As XmlDocument) As Boolean
        Dim oFile As New TPSingleFile
        Try
            ' TPSingleFile.Save shows its own save dialog starting in the sessions directory, and
            ' returns False on cancel, on an empty document or on a write error.
            Return oFile.Save(oDoc, TPFile.FileType.TPQuestions, m_sSessionsDirectory)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
End Namespace
