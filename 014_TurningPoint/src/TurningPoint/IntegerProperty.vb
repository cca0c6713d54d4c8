Namespace TurningPoint.Animation.Property
''' <summary>
''' An integer property of an object, named by propertyName (for example a form's "Height"),
''' that an Animator steps through its values.
''' </summary>
Public Class IntegerProperty
    Public propertyName As String
    Public targetObject As Object

    Public Property Value() As Integer
        Get
            Return CInt(CallByName(targetObject, propertyName, CallType.Get))
        End Get
        Set(ByVal value As Integer)
            CallByName(targetObject, propertyName, CallType.Let, value)
        End Set
    End Property
End Class
End Namespace
