' Converts a System.Drawing image into an OLE IPictureDisp picture for COM callers. It does this
' through a nested subclass that reaches a protected helper of the Windows Forms AxHost class.
#Region " Using directives "

Imports Microsoft.Office.Core
Imports System.Resources
Imports System.Web.Services.Protocols
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Security
Imports System.DirectoryServices
Imports System.Management
Imports System.Data.OleDb
Imports System.Timers
Imports System.Runtime.Serialization.Formatters.Binary

Imports Microsoft.Win32

Imports ZaltaRo
Imports QPData
Imports TurningPoint.QuestionPoint
Imports TurningPoint.CommandEvents
Imports TurningPoint.CommonControls
Imports TurningPoint.ListView
Imports TurningPoint.Upgrade
Imports TurningPoint.Registration
Imports TurningPoint.CommonMethods
Imports TurningPoint.PowerPointMethods
Imports TurningPoint.LiveSessionActions
Imports TurningPoint.Exporting
Imports TurningPoint.Reporting
Imports TurningPoint.Reporting.ReportWizardMethods
Imports TurningPoint.Certification
Imports TurningPoint.PresentationCommands
Imports TurningPoint.Service
Imports TurningPoint.Device

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Outlook

Imports ChilkatDotNet
#End Region

Namespace TurningPoint
Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2
    Implements ICustomTaskPaneConsumer
    Implements IRibbonExtensibility

    Private Delegate Sub NotifyShutdown()

#Region "Helpers"

    ''' <summary>
    ''' Inherits AxHost only to reach its protected shared GetIPictureDispFromPicture; no ActiveX
    ''' control is hosted.
    ''' </summary>
    Friend Class ImageConverter
        Inherits AxHost

        Public Sub New()
            ' AxHost has no parameterless constructor, so a class ID argument must be passed;
            ' Nothing is given because no control is ever created.
            MyBase.New(Nothing)
        End Sub

        ''' <summary>
        ''' Shared, so callers convert an image without constructing an ImageConverter.
        ''' </summary>
        Public Shared Function convert(ByVal image As Image) As stdole.IPictureDisp
            Return GetIPictureDispFromPicture(image)
        End Function

    End Class

#End Region

End Class
End Namespace
