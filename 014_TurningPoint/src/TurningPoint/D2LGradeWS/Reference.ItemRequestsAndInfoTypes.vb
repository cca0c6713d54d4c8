' Defines the XML message and data classes used to talk to a grades web service: request objects
' that name an org unit, user, grade object or grade item for set, get, create and delete calls,
' and data types describing users, org units and grade values. Every class is a plain holder whose
' public properties XmlSerializer maps to child elements, or to an attribute or text where marked,
' in the XML namespace set on that type; no class here validates or computes anything. Nullable
' numbers and dates marked IsNullable travel as nil elements when empty, while plain Decimal and
' Boolean members without a declared default are always written. The org-unit classes form an
' inheritance tree that the serializer resolves through xsi:type, and the XmlInclude lists on the
' base classes are what let it do so.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LGradeWS

    ''' <summary>
    ''' Request for setting an adjusted final grade. It names only the org unit and the user, with
    ''' no grade object id, and carries the grade as a separate Numerator and Denominator. The class
    ''' attributes let XmlSerializer and the runtime serializer handle it, make the debugger step
    ''' over its accessors, and put its elements in the grades-management WSDL namespace, so editing
    ''' that namespace string changes the XML the service receives.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class SetAdjustedFinalGradeValueRequest

        ''' <summary>
        ''' Backing store for OrgUnitId. The XML element is named after the property, not this
        ''' field, so renaming the property changes the wire format while renaming the field does
        ''' not.
        ''' </summary>
        Private orgUnitIdField As Identifier

        Private userIdField As Identifier

        ''' <summary>
        ''' Nullable so that "no value" stays distinct from zero on the wire; see the IsNullable
        ''' mapping on Numerator below.
        ''' </summary>
        Private numeratorField As System.Nullable(Of Decimal)

        Private denominatorField As System.Nullable(Of Decimal)

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                ' Assigns the value as given with no checks; the same pass-through setter pattern
                ' is used by every property in this document.
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set(ByVal value As Identifier)
                Me.userIdField = value
            End Set
        End Property

        ''' <summary>
        ''' IsNullable=True makes XmlSerializer write an empty Numerator as an element flagged
        ''' xsi:nil="true" instead of leaving it out, so the element is always present; a value such
        ''' as 42.5 is written as the plain text 42.5.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Numerator() As System.Nullable(Of Decimal)
            Get
                Return Me.numeratorField
            End Get
            Set(ByVal value As System.Nullable(Of Decimal))
                Me.numeratorField = value
            End Set
        End Property

        ''' <summary>
        ''' Same nil mapping as Numerator. The two are independent, so one can carry a value while
        ''' the other is nil, and nothing here checks that both are set or that the denominator is
        ''' non-zero.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Denominator() As System.Nullable(Of Decimal)
            Get
                Return Me.denominatorField
            End Get
            Set(ByVal value As System.Nullable(Of Decimal))
                Me.denominatorField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Request for recording a pass/fail grade for one user on one grade object within an org unit.
    ''' Unlike the adjusted-final request it names a GradeObjectId, and the grade travels as a
    ''' PassFailValueType rather than as numbers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class SetPassFailGradeValueRequest

        Private orgUnitIdField As Identifier

        Private gradeObjectIdField As Identifier

        Private userIdField As Identifier

        ''' <summary>
        ''' Holds the grade itself; its XML form is whatever PassFailValueType defines, and the
        ''' element is named PassFailValue after the property.
        ''' </summary>
        Private passFailValueField As PassFailValueType

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property GradeObjectId() As Identifier
            Get
                Return Me.gradeObjectIdField
            End Get
            Set(ByVal value As Identifier)
                Me.gradeObjectIdField = value
            End Set
        End Property

        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set(ByVal value As Identifier)
                Me.userIdField = value
            End Set
        End Property

        Public Property PassFailValue() As PassFailValueType
            Get
                Return Me.passFailValueField
            End Get
            Set(ByVal value As PassFailValueType)
                Me.passFailValueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Request for a numeric grade on one grade object for one user. Only the points numerator is
    ''' sent; this shape has no denominator, unlike SetAdjustedFinalGradeValueRequest, which sends
    ''' both parts.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class SetNumericGradeValueRequest

        Private orgUnitIdField As Identifier

        Private gradeObjectIdField As Identifier

        Private userIdField As Identifier

        ''' <summary>
        ''' Nullable Decimal, so leaving it unset is not the same as sending 0.
        ''' </summary>
        Private pointsNumeratorField As System.Nullable(Of Decimal)

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property GradeObjectId() As Identifier
            Get
                Return Me.gradeObjectIdField
            End Get
            Set(ByVal value As Identifier)
                Me.gradeObjectIdField = value
            End Set
        End Property

        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set(ByVal value As Identifier)
                Me.userIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Marked IsNullable: Nothing still produces a PointsNumerator element flagged xsi:nil,
        ''' while 0 is written as the literal 0. The two cases are distinct on the wire and must not
        ''' be confused by callers.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property PointsNumerator() As System.Nullable(Of Decimal)
            Get
                Return Me.pointsNumeratorField
            End Get
            Set(ByVal value As System.Nullable(Of Decimal))
                Me.pointsNumeratorField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Text-valued counterpart of the numeric and pass/fail set requests, addressed by the same org
    ''' unit, grade object and user trio.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class SetTextGradeValueRequest

        Private orgUnitIdField As Identifier

        Private gradeObjectIdField As Identifier

        Private userIdField As Identifier

        ''' <summary>
        ''' A String with no IsNullable mapping. When it is Nothing the serializer leaves the
        ''' GradeText element out entirely, whereas an empty string produces an empty element.
        ''' </summary>
        Private gradeTextField As String

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property GradeObjectId() As Identifier
            Get
                Return Me.gradeObjectIdField
            End Get
            Set(ByVal value As Identifier)
                Me.gradeObjectIdField = value
            End Set
        End Property

        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set(ByVal value As Identifier)
                Me.userIdField = value
            End Set
        End Property

        Public Property GradeText() As String
            Get
                Return Me.gradeTextField
            End Get
            Set(ByVal value As String)
                Me.gradeTextField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Request for deleting a grade item in an org unit. Its id property is GradeItemId, not
    ''' GradeObjectId as in the other requests, so the element sent is named GradeItemId; renaming
    ''' the property to match the others would change the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class DeleteGradeItemRequest

        Private orgUnitIdField As Identifier

        Private gradeItemIdField As Identifier

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property GradeItemId() As Identifier
            Get
                Return Me.gradeItemIdField
            End Get
            Set(ByVal value As Identifier)
                Me.gradeItemIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Carries only the org unit id, so this call is scoped by org unit alone, with no grade object
    ''' or user named.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class GetAdjustedFinalGradeItemRequest

        Private orgUnitIdField As Identifier

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same single-field shape as GetAdjustedFinalGradeItemRequest but a separate class, so each
    ''' call keeps its own XML type. The two are not interchangeable even though their properties
    ''' match.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class GetCalculatedFinalGradeItemRequest

        Private orgUnitIdField As Identifier

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Fetch request for a text grade item, naming the org unit and the grade object; no user is
    ''' included.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class GetTextGradeItemRequest

        Private orgUnitIdField As Identifier

        Private gradeObjectIdField As Identifier

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property GradeObjectId() As Identifier
            Get
                Return Me.gradeObjectIdField
            End Get
            Set(ByVal value As Identifier)
                Me.gradeObjectIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same fields as GetTextGradeItemRequest and GetNumericGradeItemRequest; only the distinct
    ''' class, and so the distinct XML type, tells these requests apart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class GetPassFailGradeItemRequest

        Private orgUnitIdField As Identifier

        Private gradeObjectIdField As Identifier

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property GradeObjectId() As Identifier
            Get
                Return Me.gradeObjectIdField
            End Get
            Set(ByVal value As Identifier)
                Me.gradeObjectIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Numeric member of the three per-grade-object get requests, addressed by org unit and grade
    ''' object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class GetNumericGradeItemRequest

        Private orgUnitIdField As Identifier

        Private gradeObjectIdField As Identifier

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property GradeObjectId() As Identifier
            Get
                Return Me.gradeObjectIdField
            End Get
            Set(ByVal value As Identifier)
                Me.gradeObjectIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Its only content is the org unit id; no filter on grade type or user is part of this shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class GetGradeObjectsByOrgUnitRequest

        Private orgUnitIdField As Identifier

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Request for creating a pass/fail grade item. MaxPoints and IsBonus are plain value types, so
    ''' both are always serialized: if the caller never sets them, the service receives MaxPoints 0
    ''' and IsBonus false rather than missing elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class CreatePassFailGradeItemRequest

        Private orgUnitIdField As Identifier

        ''' <summary>
        ''' The Name element is omitted when this is Nothing, since no IsNullable mapping applies to
        ''' it.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' Non-nullable Decimal defaulting to 0, so this shape cannot express "no maximum"; a
        ''' caller that forgets to set it sends 0.
        ''' </summary>
        Private maxPointsField As Decimal

        Private isBonusField As Boolean

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property MaxPoints() As Decimal
            Get
                Return Me.maxPointsField
            End Get
            Set(ByVal value As Decimal)
                Me.maxPointsField = value
            End Set
        End Property

        Public Property IsBonus() As Boolean
            Get
                Return Me.isBonusField
            End Get
            Set(ByVal value As Boolean)
                Me.isBonusField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Numeric grade-item creation request. It repeats the pass/fail creation fields and adds
    ''' CanExceedMaxPoints. The two classes share no base class, so a field added to one has to be
    ''' added to the other by hand.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class CreateNumericGradeItemRequest

        Private orgUnitIdField As Identifier

        Private nameField As String

        Private maxPointsField As Decimal

        Private isBonusField As Boolean

        ''' <summary>
        ''' Defaults to False and, like the other Booleans here, is written even when unset, so a
        ''' missing assignment sends false explicitly.
        ''' </summary>
        Private canExceedMaxPointsField As Boolean

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property MaxPoints() As Decimal
            Get
                Return Me.maxPointsField
            End Get
            Set(ByVal value As Decimal)
                Me.maxPointsField = value
            End Set
        End Property

        Public Property IsBonus() As Boolean
            Get
                Return Me.isBonusField
            End Get
            Set(ByVal value As Boolean)
                Me.isBonusField = value
            End Set
        End Property

        Public Property CanExceedMaxPoints() As Boolean
            Get
                Return Me.canExceedMaxPointsField
            End Get
            Set(ByVal value As Boolean)
                Me.canExceedMaxPointsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Text grade-item creation carries only the org unit and the name; this shape has no point or
    ''' bonus fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> _
    Public Class CreateTextGradeItemRequest

        Private orgUnitIdField As Identifier

        Private nameField As String

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Pairs a string with a NotAuthorized flag on one element: the string becomes the element's
    ''' text content and the flag an XML attribute. Its layout matches UserInfoPrivacyUsernameType
    ''' and UserInfoPrivacy20Type; they are kept as separate classes so each maps to its own schema
    ''' type in the users namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")> _
    Public Class UserInfoPrivacy50Type

        ''' <summary>
        ''' Initialised to False to match the DefaultValue below. When reading, an element without
        ''' the attribute leaves the flag False; when writing, False is the value the serializer
        ''' treats as the default.
        ''' </summary>
        Private notAuthorizedField As Boolean = False

        Private valueField As String

        ''' <summary>
        ''' DefaultValue(False) makes XmlSerializer skip the NotAuthorized attribute while it is
        ''' False, so it only appears as NotAuthorized="true". If the initializer and this default
        ''' ever disagreed, an unset flag would start being written out.
        ''' </summary>
        <System.ComponentModel.DefaultValueAttribute(False), _
         System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property NotAuthorized() As Boolean
            Get
                Return Me.notAuthorizedField
            End Get
            Set(ByVal value As Boolean)
                Me.notAuthorizedField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlText writes Value as the element's own text rather than as a child element; a Nothing
        ''' value yields an element with no text, and reading an empty element gives an empty or
        ''' Nothing Value.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As String)
                Me.valueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same attribute-plus-text layout as UserInfoPrivacy50Type; UserBasicInfo uses it for
    ''' Username.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")> _
    Public Class UserInfoPrivacyUsernameType

        ''' <summary>
        ''' Same False default and attribute-skipping rule as in UserInfoPrivacy50Type.
        ''' </summary>
        Private notAuthorizedField As Boolean = False

        Private valueField As String

        <System.ComponentModel.DefaultValueAttribute(False), _
         System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property NotAuthorized() As Boolean
            Get
                Return Me.notAuthorizedField
            End Get
            Set(ByVal value As Boolean)
                Me.notAuthorizedField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As String)
                Me.valueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same layout again. UserBasicInfo uses it for both FirstName and LastName, so each name
    ''' carries its own NotAuthorized flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")> _
    Public Class UserInfoPrivacy20Type

        Private notAuthorizedField As Boolean = False

        Private valueField As String

        <System.ComponentModel.DefaultValueAttribute(False), _
         System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property NotAuthorized() As Boolean
            Get
                Return Me.notAuthorizedField
            End Get
            Set(ByVal value As Boolean)
                Me.notAuthorizedField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As String)
                Me.valueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' User record made of an id plus four wrapper-typed fields. The class sits in the users v1_1
    ''' namespace while the wrapper types it holds are declared in v1_0, so each property's content
    ''' follows its own class's XML type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_1")> _
    Public Class UserBasicInfo

        Private userIdField As Identifier

        ''' <summary>
        ''' A wrapper object rather than a String: callers read FirstName.Value, and must first
        ''' check FirstName for Nothing, because an absent element leaves the property unset.
        ''' </summary>
        Private firstNameField As UserInfoPrivacy20Type

        Private lastNameField As UserInfoPrivacy20Type

        Private usernameField As UserInfoPrivacyUsernameType

        ''' <summary>
        ''' Uses the 50 wrapper while the name fields use the 20 wrapper; in code the classes differ
        ''' only in their XML type.
        ''' </summary>
        Private orgDefinedIdField As UserInfoPrivacy50Type

        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set(ByVal value As Identifier)
                Me.userIdField = value
            End Set
        End Property

        Public Property FirstName() As UserInfoPrivacy20Type
            Get
                Return Me.firstNameField
            End Get
            Set(ByVal value As UserInfoPrivacy20Type)
                Me.firstNameField = value
            End Set
        End Property

        Public Property LastName() As UserInfoPrivacy20Type
            Get
                Return Me.lastNameField
            End Get
            Set(ByVal value As UserInfoPrivacy20Type)
                Me.lastNameField = value
            End Set
        End Property

        Public Property Username() As UserInfoPrivacyUsernameType
            Get
                Return Me.usernameField
            End Get
            Set(ByVal value As UserInfoPrivacyUsernameType)
                Me.usernameField = value
            End Set
        End Property

        Public Property OrgDefinedId() As UserInfoPrivacy50Type
            Get
                Return Me.orgDefinedIdField
            End Get
            Set(ByVal value As UserInfoPrivacy50Type)
                Me.orgDefinedIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Text paired with an IsHtml flag. Both are written as child elements and IsHtml is always
    ''' present; nothing here converts or checks the text against the flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")> _
    Public Class RichTextInfo

        Private textField As String

        Private isHtmlField As Boolean

        Public Property Text() As String
            Get
                Return Me.textField
            End Get
            Set(ByVal value As String)
                Me.textField = value
            End Set
        End Property

        Public Property IsHtml() As Boolean
            Get
                Return Me.isHtmlField
            End Get
            Set(ByVal value As Boolean)
                Me.isHtmlField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Abstract root of the org-unit tree, holding id, name and code. Being MustInherit, it cannot
    ''' be created by the serializer directly: on reading, the element's xsi:type picks one of the
    ''' 11 subclasses listed in XmlInclude, and on writing, those entries let the serializer emit
    ''' the derived type. A new subclass left out of this list cannot be serialized through an
    ''' OrgUnitInfo-typed member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SectionInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GroupInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GroupInfo1_1)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OrganizationInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GroupableInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SemesterInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DepartmentInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CourseOfferingInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CourseOfferingInfo1_1)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CourseTemplateInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CustomOrgUnitInfo))> _
    Public MustInherit Class OrgUnitInfo

        ''' <summary>
        ''' Shared by every org unit subclass; XmlSerializer writes these base members before any
        ''' members a subclass declares.
        ''' </summary>
        Private orgUnitIdField As Identifier

        Private nameField As String

        Private codeField As String

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set(ByVal value As String)
                Me.codeField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Concrete org unit that adds only a rich-text Description, written after the inherited id,
    ''' name and code elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")> _
    Public Class SectionInfo
        Inherits OrgUnitInfo

        ''' <summary>
        ''' Object-valued; when Nothing no Description element is written, and readers get Nothing
        ''' back for an absent one.
        ''' </summary>
        Private descriptionField As RichTextInfo

        Public Property Description() As RichTextInfo
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As RichTextInfo)
                Me.descriptionField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Concrete group org unit with a group type id and a description. It lists GroupInfo1_1 in its
    ''' own XmlInclude, so a member declared as GroupInfo can still carry the 1_1 form.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GroupInfo1_1))> _
    Public Class GroupInfo
        Inherits OrgUnitInfo

        ''' <summary>
        ''' A second Identifier alongside the inherited OrgUnitId; the two are separate elements and
        ''' nothing links them here.
        ''' </summary>
        Private groupTypeIdField As Identifier

        Private descriptionField As RichTextInfo

        Public Property GroupTypeId() As Identifier
            Get
                Return Me.groupTypeIdField
            End Get
            Set(ByVal value As Identifier)
                Me.groupTypeIdField = value
            End Set
        End Property

        Public Property Description() As RichTextInfo
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As RichTextInfo)
                Me.descriptionField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Extends GroupInfo with a category string and a self-enrolment flag and is placed in the
    ''' orgunits v1_1 namespace, while its inherited members are declared by the v1_0 classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_1")> _
    Public Class GroupInfo1_1
        Inherits GroupInfo

        Private groupCategoryField As String

        ''' <summary>
        ''' Always written and read as false when the element is absent.
        ''' </summary>
        Private canSelfEnrollField As Boolean

        Public Property GroupCategory() As String
            Get
                Return Me.groupCategoryField
            End Get
            Set(ByVal value As String)
                Me.groupCategoryField = value
            End Set
        End Property

        Public Property CanSelfEnroll() As Boolean
            Get
                Return Me.canSelfEnrollField
            End Get
            Set(ByVal value As Boolean)
                Me.canSelfEnrollField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Concrete leaf with nothing beyond OrgUnitInfo's members; it gives the serializer a
    ''' non-abstract type to map this kind of org unit to.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")> _
    Public Class OrganizationInfo
        Inherits OrgUnitInfo

    End Class

    ''' <summary>
    ''' Second abstract level holding a path, an active flag and an optional date range, shared by
    ''' course offerings, templates, semesters, departments and custom units. Its own XmlInclude
    ''' list repeats those six types so a member declared as GroupableInfo can also be resolved.
    ''' SectionInfo, GroupInfo and OrganizationInfo derive from OrgUnitInfo directly and do not get
    ''' these fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CourseOfferingInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CourseOfferingInfo1_1)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CourseTemplateInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CustomOrgUnitInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SemesterInfo)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DepartmentInfo))> _
    Public MustInherit Class GroupableInfo
        Inherits OrgUnitInfo

        Private pathField As String

        Private isActiveField As Boolean

        ''' <summary>
        ''' Nullable Date; StartDate and EndDate are independent, and nothing here checks that the
        ''' start comes before the end.
        ''' </summary>
        Private startDateField As System.Nullable(Of Date)

        Private endDateField As System.Nullable(Of Date)

        Public Property Path() As String
            Get
                Return Me.pathField
            End Get
            Set(ByVal value As String)
                Me.pathField = value
            End Set
        End Property

        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set(ByVal value As Boolean)
                Me.isActiveField = value
            End Set
        End Property

        ''' <summary>
        ''' An empty start date is sent as a nil element rather than dropped; a set value is written
        ''' in xs:dateTime form.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property StartDate() As System.Nullable(Of Date)
            Get
                Return Me.startDateField
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Me.startDateField = value
            End Set
        End Property

        ''' <summary>
        ''' Same nil mapping as StartDate, so an open-ended range is expressed as a nil EndDate.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property EndDate() As System.Nullable(Of Date)
            Get
                Return Me.endDateField
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Me.endDateField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Course offering with registration and sections flags. It lists its 1_1 extension in
    ''' XmlInclude, so either form can arrive where a CourseOfferingInfo is declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CourseOfferingInfo1_1))> _
    Public Class CourseOfferingInfo
        Inherits GroupableInfo

        Private canRegisterField As Boolean

        Private allowSectionsField As Boolean

        Public Property CanRegister() As Boolean
            Get
                Return Me.canRegisterField
            End Get
            Set(ByVal value As Boolean)
                Me.canRegisterField = value
            End Set
        End Property

        Public Property AllowSections() As Boolean
            Get
                Return Me.allowSectionsField
            End Get
            Set(ByVal value As Boolean)
                Me.allowSectionsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds group and section presence flags and the semester and department names, in the v1_1
    ''' namespace. The names are plain strings, not references to SemesterInfo or DepartmentInfo
    ''' objects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_1")> _
    Public Class CourseOfferingInfo1_1
        Inherits CourseOfferingInfo

        Private hasGroupsField As Boolean

        Private hasSectionsField As Boolean

        Private semesterNameField As String

        Private departmentNameField As String

        Public Property HasGroups() As Boolean
            Get
                Return Me.hasGroupsField
            End Get
            Set(ByVal value As Boolean)
                Me.hasGroupsField = value
            End Set
        End Property

        Public Property HasSections() As Boolean
            Get
                Return Me.hasSectionsField
            End Get
            Set(ByVal value As Boolean)
                Me.hasSectionsField = value
            End Set
        End Property

        Public Property SemesterName() As String
            Get
                Return Me.semesterNameField
            End Get
            Set(ByVal value As String)
                Me.semesterNameField = value
            End Set
        End Property

        Public Property DepartmentName() As String
            Get
                Return Me.departmentNameField
            End Get
            Set(ByVal value As String)
                Me.departmentNameField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds nothing to GroupableInfo; it is a named concrete type the serializer can instantiate
    ''' for this kind of unit.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")> _
    Public Class CourseTemplateInfo
        Inherits GroupableInfo

    End Class

    ''' <summary>
    ''' Concrete GroupableInfo with no extra members, as with CourseTemplateInfo.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")> _
    Public Class SemesterInfo
        Inherits GroupableInfo

    End Class

    ''' <summary>
    ''' Concrete GroupableInfo with no extra members; CourseOfferingInfo1_1 refers to a department
    ''' only by its name string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")> _
    Public Class DepartmentInfo
        Inherits GroupableInfo

    End Class

    ''' <summary>
    ''' The only GroupableInfo subclass with its own id field, OrgUnitTypeId, which sits alongside
    ''' the inherited OrgUnitId.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")> _
    Public Class CustomOrgUnitInfo
        Inherits GroupableInfo

        Private orgUnitTypeIdField As Identifier

        Public Property OrgUnitTypeId() As Identifier
            Get
                Return Me.orgUnitTypeIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitTypeIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Grade value for one user on one grade object in one org unit, in the grades xsd namespace.
    ''' It carries two numerator/denominator pairs, raw points and weighted, each part nullable on
    ''' its own, plus text, a CalculationStatus and dropped/released flags. Nothing in the class
    ''' computes one pair from the other or checks them against each other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/xsd/grades-v1_0")> _
    Public Class GradeValueInfo

        Private orgUnitIdField As Identifier

        Private userIdField As Identifier

        Private gradeObjectIdField As Identifier

        ''' <summary>
        ''' Points 8 out of 10 arrive as PointsNumerator 8 and PointsDenominator 10 in separate
        ''' elements; any ratio such as 0.8 has to be computed by the caller, who must also handle
        ''' either part being Nothing.
        ''' </summary>
        Private pointsNumeratorField As System.Nullable(Of Decimal)

        Private pointsDenominatorField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' Kept apart from the points pair; a nil here says nothing about whether the points values
        ''' are present.
        ''' </summary>
        Private weightedNumeratorField As System.Nullable(Of Decimal)

        Private weightedDenominatorField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' Left out of the XML when Nothing; text may accompany the numbers or stand alone, since
        ''' the fields are independent.
        ''' </summary>
        Private gradeTextField As String

        ''' <summary>
        ''' Stored as received; its XML form is defined by CalculationStatus, not by this class.
        ''' </summary>
        Private statusField As CalculationStatus

        ''' <summary>
        ''' IsDropped and IsReleased are always written, and read as false when a response omits
        ''' them.
        ''' </summary>
        Private isDroppedField As Boolean

        Private isReleasedField As Boolean

        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set(ByVal value As Identifier)
                Me.orgUnitIdField = value
            End Set
        End Property

        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set(ByVal value As Identifier)
                Me.userIdField = value
            End Set
        End Property

        Public Property GradeObjectId() As Identifier
            Get
                Return Me.gradeObjectIdField
            End Get
            Set(ByVal value As Identifier)
                Me.gradeObjectIdField = value
            End Set
        End Property

        ''' <summary>
        ''' All four number elements use the same nil mapping, so a response can mark any of them
        ''' empty without dropping the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property PointsNumerator() As System.Nullable(Of Decimal)
            Get
                Return Me.pointsNumeratorField
            End Get
            Set(ByVal value As System.Nullable(Of Decimal))
                Me.pointsNumeratorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property PointsDenominator() As System.Nullable(Of Decimal)
            Get
                Return Me.pointsDenominatorField
            End Get
            Set(ByVal value As System.Nullable(Of Decimal))
                Me.pointsDenominatorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property WeightedNumerator() As System.Nullable(Of Decimal)
            Get
                Return Me.weightedNumeratorField
            End Get
            Set(ByVal value As System.Nullable(Of Decimal))
                Me.weightedNumeratorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property WeightedDenominator() As System.Nullable(Of Decimal)
            Get
                Return Me.weightedDenominatorField
            End Get
            Set(ByVal value As System.Nullable(Of Decimal))
                Me.weightedDenominatorField = value
            End Set
        End Property

        Public Property GradeText() As String
            Get
                Return Me.gradeTextField
            End Get
            Set(ByVal value As String)
                Me.gradeTextField = value
            End Set
        End Property

        Public Property Status() As CalculationStatus
            Get
                Return Me.statusField
            End Get
            Set(ByVal value As CalculationStatus)
                Me.statusField = value
            End Set
        End Property

        Public Property IsDropped() As Boolean
            Get
                Return Me.isDroppedField
            End Get
            Set(ByVal value As Boolean)
                Me.isDroppedField = value
            End Set
        End Property

        Public Property IsReleased() As Boolean
            Get
                Return Me.isReleasedField
            End Get
            Set(ByVal value As Boolean)
                Me.isReleasedField = value
            End Set
        End Property
    End Class

End Namespace
