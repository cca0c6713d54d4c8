' Sets up a dialog for participant-list information and converts old list files to the newer
' format. The constructor and ShowPartInfoDialog both record the list path, but only if the file
' exists. They then start tmrOpen, so later loading runs from the timer rather than inline.
' ChangeTo2008FileExtension backs up a .tpp file, writes a converted .tpl file next to it, and
' deletes the original.
Imports System.IO
Imports System.Threading
Imports System.Drawing.Printing
Imports System.Windows.Forms

Partial Public Class TPPartInfoDialog
    Inherits System.Windows.Forms.Form

#Region "Private Variables"
    ''' <summary>
    ''' Per-user application data folder with two fixed subfolders appended.
    ''' </summary>
    Private APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
                "\AlvaTra" & "\TurningPoint"


    Private m_oldRow As Integer = 0
    Private m_oldCol As Integer = 0
    Private m_oHeadersHash As New Hashtable
    Private m_ChangesSaved As Boolean = True
    Public GroupStyle As New DataGridViewCellStyle
    Public FrozenStyle As New DataGridViewCellStyle
    Public NormalStyle As New DataGridViewCellStyle
    Public DuplicateStyle As New DataGridViewCellStyle
    Private m_InvalidPoints As Boolean = False
    Private CellValueList As New ArrayList
    Private CellValueLocList As New ArrayList
    Private m_SearchList As New ArrayList
    Private m_ReplaceList As New ArrayList
    Private iStep As Integer = 0


#End Region

#Region "Controls"
#End Region

#Region "Properties"
    Public ReadOnly Property Edited() As Boolean
        Get
            Return _Edited
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New(Optional ByVal Duplicates As Boolean = False, Optional ByVal listpath As String = "")
        ' A non-empty path that does not exist leaves m_sListPath unchanged rather than clearing
        ' it.
        If listpath <> "" Then
            If File.Exists(listpath) = True Then m_sListPath = listpath
        Else
            m_sListPath = ""
        End If

        m_bCheckDuplicates = Duplicates
        DataMethods.m_oSettings.GetSettings()
        m_sCustomSavePath = DataMethods.m_oSettings.TPSavePath
        ' The saved path is kept only if it already holds TurningPoint\Participants; otherwise the
        ' user's Documents folder is used.
        If Directory.Exists(m_sCustomSavePath & "\TurningPoint\Participants") = False Then
            m_sCustomSavePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If

        If Language.DISPLAYTEXT.Count <= 0 Then Language.InitLanguage()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Language.RTLAlignForm(Me)
        If DataMethods.ValidFields.Count = 0 Then DataMethods.FillValidFieldsHash()

        SetFormText()
        SetGroupStyles()
        ' Pending window messages are processed before the timer starts, so the form can paint
        ' before list loading begins.
        Windows.Forms.Application.DoEvents()
        tmrOpen.Start()

    End Sub


#End Region

#Region "Functions"


    Private Function ChangeTo2008FileExtension(ByVal TPPFileName As String) As String

        Dim counter As Integer = 1
        Dim sFile As String = TPPFileName

        ' copy the .tpp file
        If File.Exists(sFile & "_2006") = True Then
            While File.Exists(sFile & "_2006(" & counter & ")") = True
                counter += 1
            End While
            sFile = sFile & "_2006(" & counter & ")"
        Else
            sFile = sFile & "_2006"
        End If
        System.IO.File.Copy(TPPFileName, sFile)

        ' Convert file from .tpp to .tpl file type
        counter = 1
        ' The last four characters are assumed to be ".tpp", so "a.tpp" becomes "a.tpl", or
        ' "a(1).tpl" if that name is taken.
        Dim sTplFile As String = TPPFileName.Remove(TPPFileName.Length - 4) & ".tpl"
        If File.Exists(sTplFile) = True Then
            While File.Exists(sTplFile.Remove(sTplFile.Length - 4) & "(" & counter & ")" & ".tpl")
                counter += 1
            End While
            sTplFile = sTplFile.Remove(sTplFile.Length - 4) & "(" & counter & ")" & ".tpl"
        End If

        DataMethods.ConvertPListTo2008Format(TPPFileName, sTplFile)


        ' Delete the file with the older extension
        Try
            System.IO.File.Delete(TPPFileName)
        Catch ex As Exception

        End Try


        ' Let the user know that the file has been converted
        DataMethods.TPMessageBox(Language.DISPLAYTEXT("InfoDlg-ChangeExtensionMsg"), Language.DISPLAYTEXT("InfoDlg-ChangeExtensionMsgTitle"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)


        Return sTplFile

    End Function

    Public Function ShowPartInfoDialog(Optional ByVal ListPath As String = "") As Boolean
        If ListPath <> "" Then
            If File.Exists(ListPath) = True Then m_sListPath = ListPath
        Else
            m_sListPath = ""
        End If
        tmrOpen.Start()
        Me.ShowDialog()
        ' Returns whether the list was edited during the modal session.
        Return _Edited
    End Function


#End Region
End Class
