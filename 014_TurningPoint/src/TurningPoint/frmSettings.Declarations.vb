' Holds the field declarations and disposal logic for a settings form. The form keeps several
' untyped object references, a selected index, a language array and the WithEvents controls it
' shows. Option Strict Off lets the Object-typed fields be used through late binding. The Dispose
' override releases the designer's component container before the base form cleans up.
Option Strict Off
Option Explicit On

Imports System
Imports System.Threading

Imports VB = Microsoft.VisualBasic
Imports ppt = Microsoft.Office.Interop.PowerPoint
Imports word = Microsoft.Office.Interop.Word
Imports Microsoft.Office.Core
Imports System.Collections.Generic

Imports TurningPoint.Utilities.Files
Imports TurningPoint.PPT
Imports TurningPoint.Utilities.Settings

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

#Region "Variables"
    ''' <summary>
    ''' These references are declared as Object, so any member access on them is resolved at run
    ''' time rather than checked at compile time. Each one stays Nothing until it is assigned.
    ''' </summary>
    Private oPres As Object
    Private oInfo As Object
    Private oSlides As Object
    Private oAnswers As Object
    Private oLeaderboards As Object
    Private oRanking As Object
    Private oTextSlides As Object
    Private oM2M As Object
    Private oGlobal As Object


    ''' <summary>
    ''' An Integer field that reads as 0 until code stores a selection in it.
    ''' </summary>
    Private m_iSelIndex As Integer




    ''' <summary>
    ''' Unlike the other controls this timer is Public, so code outside the form can reach it.
    ''' WithEvents lets Handles clauses bind to its Tick event.
    ''' </summary>
    Public WithEvents tmrNewPollItem As System.Windows.Forms.Timer

    ''' <summary>
    ''' The array is Nothing until it is dimensioned, so reading its bounds or elements before then
    ''' fails.
    ''' </summary>
    Private m_sLanguages() As Langs
#End Region

    ''' <summary>
    ''' Declaring these controls WithEvents lets event handlers attach through Handles clauses.
    ''' Because they are Friend, other code in the same assembly can reach them.
    ''' </summary>
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents SettingsView As MyListView.MyListView
    Friend WithEvents TVSelection As System.Windows.Forms.TreeView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents optAdvanced As System.Windows.Forms.RadioButton
    Friend WithEvents optCommon As System.Windows.Forms.RadioButton
    Friend WithEvents SettingCombo1 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents tmrApply As System.Windows.Forms.Timer
    Friend WithEvents txtSettings As System.Windows.Forms.TextBox
    Friend WithEvents lblSettingDesc As System.Windows.Forms.Label
    Friend WithEvents lblSettingDescTitle As System.Windows.Forms.Label
    Friend WithEvents MenuSettingsView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CountdownSoundDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnApplyAll As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabSettings As System.Windows.Forms.TabPage
    Friend WithEvents TabPolling As System.Windows.Forms.TabPage
    Friend WithEvents chkMag As System.Windows.Forms.CheckBox
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents PollView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tmrRefreshDeviceList As System.Windows.Forms.Timer
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents btnDefaults As System.Windows.Forms.Button
    Friend WithEvents lblUserInfo As System.Windows.Forms.Label
    Friend WithEvents txtUserInformation As System.Windows.Forms.TextBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents btnRestoreDefaults As System.Windows.Forms.Button
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the explicit disposing path touches the managed container; the finalizer path
        ' passes False and skips it. The Nothing check covers a form that never created any
        ' non-visual components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths so the form's own handle and child controls are always
        ' released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblCopy As Label
    Friend WithEvents ImageList2 As ImageList

#Region "Properties"

    ''' <summary>
    ''' Despite sitting in the Properties region, this is a private field, and it holds Nothing
    ''' until a list item is assigned.
    ''' </summary>
    Private lvItem As ListViewItem

#End Region




End Class
End Namespace
