Imports System.ComponentModel

Namespace TurningPoint
''' <summary>
''' Base of the settings objects shown in a PropertyGrid. It describes itself through
''' GlobalizedPropertyDescriptor, so the grid shows each property's name, description and
''' category translated through DISPLAYTEXT.
''' </summary>
Public Class GlobalizedObject
    Implements ICustomTypeDescriptor

    Private m_oGlobalizedProps As PropertyDescriptorCollection

    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' Wraps every property in a GlobalizedPropertyDescriptor; the wrapped set is built once.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        If m_oGlobalizedProps Is Nothing Then
            Dim oBaseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, attributes, True)
            m_oGlobalizedProps = New PropertyDescriptorCollection(Nothing)
            For Each oProp As PropertyDescriptor In oBaseProps
                m_oGlobalizedProps.Add(New GlobalizedPropertyDescriptor(oProp))
            Next
        End If
        Return m_oGlobalizedProps
    End Function

    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
End Class
End Namespace
