Namespace TurningPoint
''' <summary>
''' This class defines the custom Exception to be used by the LMS
''' <example>
''' The code below shows how the LMSException is used.
''' <code>
'''  Try
'''  Catch ex as LMSException
'''     MsgBox(ex.Message)
'''  End Try
''' </code>
''' </example>
''' </summary>
Public Class LMSException
    Inherits Exception

    ''' <summary>
    ''' Every constructor assigns this, so an exception built without a type reports LMSGeneral.
    ''' </summary>
    Private exType As Type = Type.LMSGeneral

    ''' <summary>
    ''' This enumeration defines the possible Exception types that the program can generate while interacting
    ''' with the client machine, server, and Learning Management System.
    ''' <example>
    ''' Here is an example of how to use the Type Enum
    ''' <code>
    '''    if (ex.ExceptionType = LMSException.Type.LMSNotFound)
    '''         MsgBox("Learning Management System not found.")
    '''     endif
    ''' </code>
    ''' </example>
    ''' </summary>
    Public Enum Type
        ''' <summary>
        ''' Values are explicit and not in declaration order; for example, LMSRequiresSSOLogin = 7
        ''' comes before LMSGeneral = 6. Test against member names, never against position or
        ''' numeric ranges.
        ''' </summary>
        LMSNotFound = 1
        LMSInstitutionNotFound = 2
        LMSCoursesNotFound = 8
        LMSLoginError = 3
        LMSIncorrectPasswordError = 31
        LMSGradebookError = 4
        LMSEmailError = 5
        LMSRequiresSSOLogin = 7
        LMSGeneral = 6
    End Enum

    ''' <summary>
    ''' This constructor creates a new custom LMSException type with a default
    ''' Type defining LMSException.Type.LMSGeneral
    ''' </summary>
    ''' <remarks> 
    ''' <example>
    ''' Create a new LMSGeneral type LMSException without a message
    ''' <code>
    '''  Dim lms as New LMSException()
    ''' </code>
    ''' </example>
    ''' </remarks>
    Sub New(Optional ByVal newType As Type = Type.LMSGeneral)
        ' No message is passed, so Message holds the framework's default exception text.
        MyBase.New
        exType = newType
    End Sub

    ''' <summary>
    ''' This constructor is used to create a new LMSException with a String message and LMSException.Type.LMSGeneral default
    ''' </summary>
    ''' <param name="message">String message to display in the LMSException.  This should be used to display information to the user.</param>
    ''' <example>
    ''' The example below creates a new LMSException with the message 'Error logging in'. 
    ''' <code>
    '''  Dim lms as New LMSException("Error logging in")
    ''' </code>
    ''' </example>
    Sub New(ByVal message As String, Optional ByVal newType As Type = Type.LMSGeneral)
        MyBase.New(message)
        exType = newType
    End Sub

    ''' <summary>
    ''' This constructor is used to create a new LMSException with a String message
    ''' and a root exception Type default to Type.LMSGeneral
    ''' </summary>
    ''' <param name="message">
    ''' A String value containing the message to be displayed to the user.
    ''' </param>
    ''' <param name="root">An exception containing the root Exception in the StackTrace.</param>
    ''' <example>
    ''' This next example shows how to create a new LMSException with a the message 'Error Logging In'
    ''' with the root exception 'DivideByZeroException'
    ''' <code>
    '''  Try
    '''    x = 10/0
    '''  Catch DivideByZeroException
    '''     Dim lms As New LMSException("Error Logging In", DivideByZeroException)
    '''  </code>
    ''' </example>
    Sub New(ByVal message As String, ByVal root As Exception, Optional ByVal newType As Type = Type.LMSGeneral)
        ' root becomes InnerException, so the original exception and its stack trace stay
        ' reachable from this one.
        MyBase.New(message, root)
        exType = newType
    End Sub

    ''' <summary>
    ''' Returns the type of this exception.  This property is READ-ONLY.
    ''' </summary>
    Public ReadOnly Property ExceptionType
        Get
            ' The property has no As clause, so this returns Object. Comparing it with a Type
            ' member relies on late binding or on a cast to LMSException.Type.
            Return exType
        End Get
    End Property

End Class
End Namespace
