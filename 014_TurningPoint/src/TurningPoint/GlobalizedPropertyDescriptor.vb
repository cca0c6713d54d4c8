' Wraps another PropertyDescriptor so that a property grid shows translated text: all value
' handling goes straight to the wrapped descriptor, while DisplayName, Description and Category
' are rebuilt on every read. Each of those three getters takes a key from a
' GlobalizedPropertyAttribute on the property, falls back to the wrapped descriptor's own text
' when that key is empty, and then looks the key up in DISPLAYTEXT. When DISPLAYTEXT has no entry
' for the key, the key itself is shown untranslated.
Imports System.ComponentModel
Imports System.ComponentModel.Design

Namespace TurningPoint
Public Class GlobalizedPropertyDescriptor
    Inherits PropertyDescriptor

    ''' <summary>
    ''' Target of every forwarded call; it is set once in the constructor and never replaced.
    ''' </summary>
    Private basePropertyDescriptor As PropertyDescriptor
    ''' <summary>
    ''' These three fields are overwritten on every getter call and only hold the last string
    ''' returned; nothing else reads them.
    ''' </summary>
    Private localizedName As String = ""
    Private localizedDescription As String = ""
    Private localizedCategory As String = ""

    Public Sub New(ByVal basePropertyDescriptor As PropertyDescriptor)
        ' The base constructor copies the wrapped descriptor's name and attributes, so Name and
        ' Attributes on this object match it.
        MyBase.New(basePropertyDescriptor)
        Me.basePropertyDescriptor = basePropertyDescriptor
    End Sub

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return basePropertyDescriptor.CanResetValue(component)
    End Function

    Public Overrides ReadOnly Property ComponentType() As Type
        Get
            Return basePropertyDescriptor.ComponentType
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return basePropertyDescriptor.GetValue(component)
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return basePropertyDescriptor.IsReadOnly
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As Type
        Get
            Return basePropertyDescriptor.PropertyType
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)
        basePropertyDescriptor.ResetValue(component)
    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        basePropertyDescriptor.SetValue(component, value)
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return basePropertyDescriptor.ShouldSerializeValue(component)
    End Function

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Dim Name As String = ""

            ' The loop does not stop at a match, and "Is" compares exact types, so a subclass of
            ' GlobalizedPropertyAttribute is ignored.
            For Each attr As Attribute In basePropertyDescriptor.Attributes
                If attr.GetType Is GetType(GlobalizedPropertyAttribute) Then
                    Name = CType(attr, GlobalizedPropertyAttribute).Name

                End If
            Next

            ' An absent attribute and one whose Name is empty are treated alike: the wrapped
            ' descriptor's DisplayName becomes the key.
            If Name.Length = 0 Then
                Name = basePropertyDescriptor.DisplayName
            End If

            ' The key doubles as the fallback text; with an attribute Name of "Speed" and no
            ' "Speed" entry in DISPLAYTEXT, the grid shows "Speed".
            If DISPLAYTEXT.Contains(Name) Then
                localizedName = DISPLAYTEXT(Name)
            Else
                localizedName = Name
            End If

            Return localizedName
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim Desc As String = ""

            For Each attr As Attribute In basePropertyDescriptor.Attributes
                If attr.GetType Is GetType(GlobalizedPropertyAttribute) Then
                    Desc = CType(attr, GlobalizedPropertyAttribute).Description
                End If
            Next

            ' The attribute constructor sets only Name, so Description stays empty unless it is
            ' given as a named argument, and the wrapped descriptor's text is used.
            If Desc.Length = 0 Then
                Desc = basePropertyDescriptor.Description
            End If

            If DISPLAYTEXT.Contains(Desc) Then
                localizedDescription = DISPLAYTEXT(Desc)
            Else
                localizedDescription = Desc
            End If

            Return localizedDescription
        End Get
    End Property

    Public Overrides ReadOnly Property Category() As String
        Get
            Dim Cat As String = ""

            For Each attr As Attribute In basePropertyDescriptor.Attributes
                If attr.GetType Is GetType(GlobalizedPropertyAttribute) Then
                    Cat = CType(attr, GlobalizedPropertyAttribute).Category
                End If
            Next

            ' Same fallback as Name and Description: an empty attribute Category leaves the
            ' property in its original category, which is still looked up for translation.
            If Cat.Length = 0 Then
                Cat = basePropertyDescriptor.Category
            End If

            If DISPLAYTEXT.Contains(Cat) Then
                localizedCategory = DISPLAYTEXT(Cat)
            Else
                localizedCategory = Cat
            End If

            Return localizedCategory

        End Get
    End Property

End Class


''' <summary>
''' Marks a property with lookup keys; an empty Description or Category means "use the property's
''' own text".
''' </summary>
<AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)> _
Public Class GlobalizedPropertyAttribute
    Inherits Attribute

    Public Sub New(ByVal Name As String)
        altName = Name
    End Sub

    Private altName As String = ""
    Private altDescription As String = ""
    Private altCategory As String = ""

    Public Property Name() As String
        Get
            Return altName
        End Get
        Set(ByVal value As String)
            altName = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return altDescription
        End Get
        Set(ByVal value As String)
            altDescription = value

        End Set
    End Property

    Public Property Category() As String
        Get
            Return altCategory
        End Get
        Set(ByVal value As String)
            altCategory = value

        End Set
    End Property

End Class
End Namespace
