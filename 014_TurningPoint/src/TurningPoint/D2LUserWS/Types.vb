Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LUserWS
    
    '''<remarks/>
    <GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     SerializableAttribute(),  _
     XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>  _
    Public Enum ErrorSeverity
        
        '''<remarks/>
        Warning
        
        '''<remarks/>
        [Error]
        
        '''<remarks/>
        Fatal
    End Enum
    
    '''<remarks/>
    <GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     SerializableAttribute(),  _
     XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>  _
    Public Enum StatusCode
        
        '''<remarks/>
        Success
        
        '''<remarks/>
        SystemFailure
        
        '''<remarks/>
        BusinessRuleFailure
        
        '''<remarks/>
        Unsupported
    End Enum
    
    '''<remarks/>
    <GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     SerializableAttribute(),  _
     XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>  _
    Public Enum SystemErrorTypeInfo
        
        '''<remarks/>
        SecurityError
        
        '''<remarks/>
        ValidationError
        
        '''<remarks/>
        ServerError
        
        '''<remarks/>
        DatabaseError
        
        '''<remarks/>
        InternalError
    End Enum
    
    '''<remarks/>
    <GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     SerializableAttribute(),  _
     XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>  _
    Public Enum GenderInfoType
        
        '''<remarks/>
        Unknown
        
        '''<remarks/>
        Male
        
        '''<remarks/>
        Female
    End Enum
    
    '''<remarks/>
    <GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     SerializableAttribute(),  _
     XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>  _
    Public Enum FormOfContactInfoType
        
        '''<remarks/>
        None
        
        '''<remarks/>
        Phone
        
        '''<remarks/>
        Email
    End Enum
    
    '''<remarks/>
    <GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     SerializableAttribute(),  _
     XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")>  _
    Public Enum OrgUnitSemanticRole
        
        '''<remarks/>
        NotSupported
        
        '''<remarks/>
        Organization
        
        '''<remarks/>
        CourseTemplate
        
        '''<remarks/>
        CourseOffering
        
        '''<remarks/>
        Group
        
        '''<remarks/>
        Section
        
        '''<remarks/>
        Semester
        
        '''<remarks/>
        Department
        
        '''<remarks/>
        Custom
    End Enum
    
End Namespace
