Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' Pieces of the grades management clients that the references above use: the responses and info
' types, the response header, and the completion arguments and delegates of the Async calls.
Namespace TurningPoint.D2LGradeWS

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SystemErrorInfo))>
    Public Class BaseErrorInfo
        Public Property Message As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/xsd/grades-v1_0")>
    Public Enum CalculationStatus
        Calculated
        NotCalculated
    End Enum

    Public Class CreateNumericGradeItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As CreateNumericGradeItemResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), CreateNumericGradeItemResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub CreateNumericGradeItemCompletedEventHandler(ByVal sender As Object, ByVal e As CreateNumericGradeItemCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class CreateNumericGradeItemResponse
        Inherits ResponseBase
        Public Property NumericItem As NumericGradeItemInfo
    End Class

    Public Class CreatePassFailGradeItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As CreatePassFailGradeItemResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), CreatePassFailGradeItemResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub CreatePassFailGradeItemCompletedEventHandler(ByVal sender As Object, ByVal e As CreatePassFailGradeItemCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class CreatePassFailGradeItemResponse
        Inherits ResponseBase
    End Class

    Public Class CreateTextGradeItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As CreateTextGradeItemResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), CreateTextGradeItemResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub CreateTextGradeItemCompletedEventHandler(ByVal sender As Object, ByVal e As CreateTextGradeItemCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class CreateTextGradeItemResponse
        Inherits ResponseBase
    End Class

    Public Class DeleteGradeItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As DeleteGradeItemResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), DeleteGradeItemResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub DeleteGradeItemCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteGradeItemCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class DeleteGradeItemResponse
        Inherits ResponseBase
    End Class

    Public Class GetAdjustedFinalGradeItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetAdjustedFinalGradeItemResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetAdjustedFinalGradeItemResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetAdjustedFinalGradeItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetAdjustedFinalGradeItemCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetAdjustedFinalGradeItemResponse
        Inherits ResponseBase
    End Class

    Public Class GetCalculatedFinalGradeItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetCalculatedFinalGradeItemResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetCalculatedFinalGradeItemResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetCalculatedFinalGradeItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetCalculatedFinalGradeItemCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetCalculatedFinalGradeItemResponse
        Inherits ResponseBase
    End Class

    Public Class GetFinalGradeSymbolsByUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetFinalGradeSymbolsByUserResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetFinalGradeSymbolsByUserResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetFinalGradeSymbolsByUserCompletedEventHandler(ByVal sender As Object, ByVal e As GetFinalGradeSymbolsByUserCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetFinalGradeSymbolsByUserResponse
        Inherits ResponseBase
    End Class

    Public Class GetFinalGradeValuesByUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetFinalGradeValuesByUserResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetFinalGradeValuesByUserResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetFinalGradeValuesByUserCompletedEventHandler(ByVal sender As Object, ByVal e As GetFinalGradeValuesByUserCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetFinalGradeValuesByUserResponse
        Inherits ResponseBase
    End Class

    Public Class GetGradeObjectsByOrgUnitCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetGradeObjectsByOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetGradeObjectsByOrgUnitResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetGradeObjectsByOrgUnitCompletedEventHandler(ByVal sender As Object, ByVal e As GetGradeObjectsByOrgUnitCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetGradeObjectsByOrgUnitResponse
        Inherits ResponseBase
        Public Property GradeObjects As GradeObjectInfo()
    End Class

    Public Class GetGradeSymbolsByGradeObjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetGradeSymbolsByGradeObjectResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetGradeSymbolsByGradeObjectResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetGradeSymbolsByGradeObjectCompletedEventHandler(ByVal sender As Object, ByVal e As GetGradeSymbolsByGradeObjectCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetGradeSymbolsByGradeObjectResponse
        Inherits ResponseBase
    End Class

    Public Class GetGradeSymbolsByUserOrgUnitCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetGradeSymbolsByUserOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetGradeSymbolsByUserOrgUnitResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetGradeSymbolsByUserOrgUnitCompletedEventHandler(ByVal sender As Object, ByVal e As GetGradeSymbolsByUserOrgUnitCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetGradeSymbolsByUserOrgUnitResponse
        Inherits ResponseBase
    End Class

    Public Class GetGradeValueByGradeObjectUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetGradeValueByGradeObjectUserResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetGradeValueByGradeObjectUserResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetGradeValueByGradeObjectUserCompletedEventHandler(ByVal sender As Object, ByVal e As GetGradeValueByGradeObjectUserCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetGradeValueByGradeObjectUserResponse
        Inherits ResponseBase
    End Class

    Public Class GetGradeValuesByGradeObjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetGradeValuesByGradeObjectResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetGradeValuesByGradeObjectResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetGradeValuesByGradeObjectCompletedEventHandler(ByVal sender As Object, ByVal e As GetGradeValuesByGradeObjectCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetGradeValuesByGradeObjectResponse
        Inherits ResponseBase
    End Class

    Public Class GetGradeValuesByOrgUnitCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetGradeValuesByOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetGradeValuesByOrgUnitResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetGradeValuesByOrgUnitCompletedEventHandler(ByVal sender As Object, ByVal e As GetGradeValuesByOrgUnitCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetGradeValuesByOrgUnitResponse
        Inherits ResponseBase
    End Class

    Public Class GetGradeValuesByOrgUnitUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetGradeValuesByOrgUnitUserResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetGradeValuesByOrgUnitUserResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetGradeValuesByOrgUnitUserCompletedEventHandler(ByVal sender As Object, ByVal e As GetGradeValuesByOrgUnitUserCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetGradeValuesByOrgUnitUserResponse
        Inherits ResponseBase
    End Class

    Public Class GetGradeValuesByUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetGradeValuesByUserResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetGradeValuesByUserResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetGradeValuesByUserCompletedEventHandler(ByVal sender As Object, ByVal e As GetGradeValuesByUserCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetGradeValuesByUserResponse
        Inherits ResponseBase
    End Class

    Public Class GetNumericGradeItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetNumericGradeItemResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetNumericGradeItemResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetNumericGradeItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetNumericGradeItemCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetNumericGradeItemResponse
        Inherits ResponseBase
        Public Property NumericGradeItem As NumericGradeItemInfo
    End Class

    Public Class GetPassFailGradeItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetPassFailGradeItemResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetPassFailGradeItemResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetPassFailGradeItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetPassFailGradeItemCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetPassFailGradeItemResponse
        Inherits ResponseBase
    End Class

    Public Class GetTextGradeItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetTextGradeItemResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetTextGradeItemResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetTextGradeItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetTextGradeItemCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class GetTextGradeItemResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/xsd/grades-v1_0")>
    Public Class GradeObjectInfo
        Public Property GradeObjectId As Identifier
        Public Property Name As String
        Public Property GradeObjectType As GradeObjectType
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/xsd/grades-v1_0")>
    Public Enum GradeObjectType
        Numeric
        PassFail
        Text
        CalculatedFinal
        AdjustedFinal
    End Enum

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/xsd/grades-v1_0")>
    Public Class NumericGradeItemInfo
        Public Property GradeObjectId As Identifier
        Public Property Name As String
        Public Property MaxPoints As Decimal
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/xsd/grades-v1_0")>
    Public Enum PassFailValueType
        Pass
        Fail
    End Enum

    Public Class RecalculateCalculatedFinalGradeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As RecalculateCalculatedFinalGradeResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), RecalculateCalculatedFinalGradeResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub RecalculateCalculatedFinalGradeCompletedEventHandler(ByVal sender As Object, ByVal e As RecalculateCalculatedFinalGradeCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class RecalculateCalculatedFinalGradeRequest
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class RecalculateCalculatedFinalGradeResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>
    Public MustInherit Class ResponseBase
        Public Property BusinessErrors As BaseErrorInfo()
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0"),  _
     System.Xml.Serialization.XmlRootAttribute("ResponseHeader", [Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0", IsNullable:=False)>
    Public Class ResponseHeaderInfo
        Inherits SoapHeaderBase
    End Class

    Public Class SetAdjustedFinalGradeValueCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As SetGradeValueResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), SetGradeValueResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub SetAdjustedFinalGradeValueCompletedEventHandler(ByVal sender As Object, ByVal e As SetAdjustedFinalGradeValueCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>
    Public Class SetGradeValueResponse
        Inherits ResponseBase
    End Class

    Public Class SetNumericGradeValueCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As SetGradeValueResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), SetGradeValueResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub SetNumericGradeValueCompletedEventHandler(ByVal sender As Object, ByVal e As SetNumericGradeValueCompletedEventArgs)

    Public Class SetPassFailGradeValueCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As SetGradeValueResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), SetGradeValueResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub SetPassFailGradeValueCompletedEventHandler(ByVal sender As Object, ByVal e As SetPassFailGradeValueCompletedEventArgs)

    Public Class SetTextGradeValueCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As SetGradeValueResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), SetGradeValueResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub SetTextGradeValueCompletedEventHandler(ByVal sender As Object, ByVal e As SetTextGradeValueCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>
    Public Class SystemErrorInfo
        Inherits BaseErrorInfo
    End Class

End Namespace
