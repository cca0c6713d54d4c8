Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://vpserver.example:97/VPService.asmx")>  _
        Public ReadOnly Property TurningPoint_WebReference_VPService() As String
            Get
                Return CType(Me("TurningPoint_WebReference_VPService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/webpadhost.asmx")>  _
        Public ReadOnly Property TurningPoint_WebPadService_WebPadHost() As String
            Get
                Return CType(Me("TurningPoint_WebPadService_WebPadHost"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://roster.vendor.example/download.asmx")>  _
        Public ReadOnly Property TurningPoint_SolvaLinWS_Download() As String
            Get
                Return CType(Me("TurningPoint_SolvaLinWS_Download"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://lmspartner.example:80/turningtool-tool/ws/grades")>  _
        Public ReadOnly Property TurningPoint_SakaiGradeWS_GradesService() As String
            Get
                Return CType(Me("TurningPoint_SakaiGradeWS_GradesService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://apidemo.performancematters.com:8080/ws/turning/login.cfc")>  _
        Public ReadOnly Property TurningPoint_PMLoginWS_loginService() As String
            Get
                Return CType(Me("TurningPoint_PMLoginWS_loginService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://apidemo.performancematters.com:8080/ws/turning/menuSelections.cfc")>  _
        Public ReadOnly Property TurningPoint_PMCourseWS_menuSelectionsService() As String
            Get
                Return CType(Me("TurningPoint_PMCourseWS_menuSelectionsService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://lmsdev2.example/mod/garbeno/soap/gradesService.php")>  _
        Public ReadOnly Property TurningPoint_MoodleGradeWS_GradesService() As String
            Get
                Return CType(Me("TurningPoint_MoodleGradeWS_GradesService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://lmsdev2.example/mod/garbeno/soap/functionalCapabilityService.php")>  _
        Public ReadOnly Property TurningPoint_MoodleFunctionalCapabilitiesWS_FunctionalCapabilityService() As String
            Get
                Return CType(Me("TurningPoint_MoodleFunctionalCapabilitiesWS_FunctionalCapabilityService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://apidemo.performancematters.com:8080/ws/turning/tests.cfc")>  _
        Public ReadOnly Property TurningPoint_PMGradeWS_testsService() As String
            Get
                Return CType(Me("TurningPoint_PMGradeWS_testsService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://lmspartner.example:80/turningtool-tool/ws/functions")>  _
        Public ReadOnly Property TurningPoint_SakaiFunctionalCapabilitiesWS_FunctionalCapabilityService() As String
            Get
                Return CType(Me("TurningPoint_SakaiFunctionalCapabilitiesWS_FunctionalCapabilityService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://lmspartner.example:80/turningtool-tool/ws/courses")>  _
        Public ReadOnly Property TurningPoint_SakaiCourseWS_CoursesService() As String
            Get
                Return CType(Me("TurningPoint_SakaiCourseWS_CoursesService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://lmsdev2.example/mod/garbeno/soap/coursesService.php")>  _
        Public ReadOnly Property TurningPoint_MoodleCourseWS_CoursesService() As String
            Get
                Return CType(Me("TurningPoint_MoodleCourseWS_CoursesService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://stdserver.example/standardsdownload.asmx")>  _
        Public ReadOnly Property TurningPoint_WSStandards_StandardsDownload() As String
            Get
                Return CType(Me("TurningPoint_WSStandards_StandardsDownload"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://monitor1.example/webstatus.asmx")>  _
        Public ReadOnly Property TurningPoint_WSRPMonitor_WebStatus() As String
            Get
                Return CType(Me("TurningPoint_WSRPMonitor_WebStatus"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/D2LWS/UserManagementService-v1.asmx")>  _
        Public ReadOnly Property TurningPoint_D2LUserWS_UserManagementService() As String
            Get
                Return CType(Me("TurningPoint_D2LUserWS_UserManagementService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/D2LWS/OrgUnitManagementService-v1.asmx")>  _
        Public ReadOnly Property TurningPoint_D2LCourseWS_OrgUnitManagementService() As String
            Get
                Return CType(Me("TurningPoint_D2LCourseWS_OrgUnitManagementService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/D2LWS/GradesManagementService.asmx")>  _
        Public ReadOnly Property TurningPoint_D2LGradeWS_GradesManagementService() As String
            Get
                Return CType(Me("TurningPoint_D2LGradeWS_GradesManagementService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/d2l/AuthenticationTokenService.asmx")>  _
        Public ReadOnly Property TurningPoint_D2LLoginWS_AuthenticationTokenService() As String
            Get
                Return CType(Me("TurningPoint_D2LLoginWS_AuthenticationTokenService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://patch.vendor.example/ttupdates/requestupdate.asmx")>  _
        Public ReadOnly Property TurningPoint_TPUpdater_RequestUpdate() As String
            Get
                Return CType(Me("TurningPoint_TPUpdater_RequestUpdate"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://regserver.example:8091/response/services/registration")>  _
        Public ReadOnly Property TurningPoint_D2LDeviceWS_RegistrationServiceService() As String
            Get
                Return CType(Me("TurningPoint_D2LDeviceWS_RegistrationServiceService"),String)
            End Get
        End Property
    End Class
    
End Namespace
