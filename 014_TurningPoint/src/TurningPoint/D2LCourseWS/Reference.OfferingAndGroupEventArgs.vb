' Carries the outcome of asynchronous web-service calls back to completion handlers. There is one
' event-argument class per operation, and each is built on AsyncCompletedEventArgs. Each class
' takes the raw results array along with the error, the cancellation flag and the caller state. It
' passes the last three to the base class and keeps the array privately. Reading Result first lets
' the base class throw if the call failed or was cancelled, and only then casts the first array
' element to the operation's response type. Several operations share a response type, so their
' classes differ only in name, and Option Strict Off relaxes implicit conversions even though
' every cast below is written out with CType.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LCourseWS
    
    ''' <summary>
    ''' Wraps the completion of the course-template update call. Its Result is typed as
    ''' UpdateOrgUnitResponse, the same type returned by the course-offering, group and section
    ''' update classes. DebuggerStepThrough makes the debugger step over these members, and
    ''' DesignerCategory "code" keeps the type opening in the code view.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateCourseTemplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the reply values as the caller supplied them. The assignment keeps a reference to
        ''' the caller's array, so later changes to that array's elements show through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend limits construction to code in the same assembly. The exception, cancelled flag
        ''' and user state end up in the inherited Error, Cancelled and UserState properties.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' VB requires the base constructor call to be the first statement, so the error and
            ' cancellation state are recorded before results is stored.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UpdateOrgUnitResponse
            Get
                ' Throws before any array access when the call did not succeed. A non-null Error
                ' surfaces wrapped in a TargetInvocationException, and Cancelled True raises
                ' InvalidOperationException, so handlers should check Error and Cancelled before
                ' touching Result.
                Me.RaiseExceptionIfNecessary
                ' Only element 0 is read, and any extra elements are ignored. A Nothing array
                ' throws NullReferenceException, an empty one throws IndexOutOfRangeException, and
                ' an element of another type throws InvalidCastException. A Nothing element comes
                ' back as Nothing.
                Return CType(Me.results(0),UpdateOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for deleting a course template. It exposes DeleteOrgUnitResponse, as do the
    ''' offering, group and section delete classes, so one handler written against that response
    ''' type can read all four.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteCourseTemplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Kept private with no setter, so callers reach the reply only through the guarded Result
        ''' getter.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteOrgUnitResponse
            Get
                ' The guard must stay ahead of the cast. Moving the cast above it would let a
                ' failed delete surface as an array or cast error instead of the original
                ' exception.
                Me.RaiseExceptionIfNecessary
                ' Example: a results array holding one DeleteOrgUnitResponse, with Error Nothing
                ' and Cancelled False, returns that object. With Cancelled True, the same array is
                ' never read.
                Return CType(Me.results(0),DeleteOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Reports the outcome of creating a course offering through its own
    ''' CreateCourseOfferingResponse. The update and delete classes for offerings instead reuse
    ''' shared org-unit response types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateCourseOfferingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' userState is passed through untouched, so a caller that starts several creates can match
        ''' each completion to the state object it supplied.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CreateCourseOfferingResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast yields Nothing rather than an exception when the first element is
                ' Nothing, so a handler should not assume a non-null response.
                Return CType(Me.results(0),CreateCourseOfferingResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for fetching a course offering. The by-code lookup class returns the
    ''' same GetCourseOfferingResponse, so both lookups can feed one result-processing routine.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCourseOfferingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Each read of Result repeats the guard and the cast instead of caching, so a failed call
        ''' throws on every access, not just the first.
        ''' </summary>
        Public ReadOnly Property Result() As GetCourseOfferingResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetCourseOfferingResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Companion of the previous class for lookup by code. Its constructor, guard and cast are
    ''' identical, so a change to how one reads results should be mirrored in the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCourseOfferingByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Matches every other constructor here: results first, then exception, cancelled and
        ''' userState, in the order the base class and field consume them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetCourseOfferingResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Both the by-id and by-code paths must place a GetCourseOfferingResponse at index
                ' 0, or this cast throws InvalidCastException.
                Return CType(Me.results(0),GetCourseOfferingResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for updating a course offering. It returns the shared UpdateOrgUnitResponse
    ''' rather than an offering-specific type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateCourseOfferingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' With no setter, nothing can replace the array after construction, so only the array's
        ''' own contents can change what Result returns.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UpdateOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Any UpdateOrgUnitResponse at index 0 casts without error, because CType checks
                ' only the runtime type, not which update operation produced the object.
                Return CType(Me.results(0),UpdateOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Delete-offering completion, sharing DeleteOrgUnitResponse with the template, group and
    ''' section delete classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteCourseOfferingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Code outside the assembly can read instances of this class but cannot construct them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteOrgUnitResponse
            Get
                ' When Error is set and Cancelled is also True, the base check throws for the
                ' error first, so the caller sees TargetInvocationException, not
                ' InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DeleteOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the list of group types. GetGroupTypesResponse belongs to this plural call only,
    ''' while the single lookup has its own GetGroupTypeResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetGroupTypesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The base class stores the exception as given. Nothing is thrown here, so a failed call
        ''' still yields a usable object whose Error can be inspected.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetGroupTypesResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The plural type matters. Because results(0) is Object, swapping in
                ' GetGroupTypeResponse would still compile but would fail at run time with
                ' InvalidCastException.
                Return CType(Me.results(0),GetGroupTypesResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion of a single group-type lookup, exposing GetGroupTypeResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetGroupTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is stored even when exception is non-null. It is then simply unreachable,
            ' because Result throws before indexing it.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetGroupTypeResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts the first element only. A results array of length 3, for example, still
                ' returns just results(0).
                Return CType(Me.results(0),GetGroupTypeResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for creating a group type, with its own CreateGroupTypeResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateGroupTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference only; the array's length and element types are not checked
            ' until Result is read.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CreateGroupTypeResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' An empty array passes the construction step silently but throws
                ' IndexOutOfRangeException here, after the success guard has passed.
                Return CType(Me.results(0),CreateGroupTypeResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Group-type updates have their own UpdateGroupTypeResponse, unlike the org-unit updates that
    ''' share UpdateOrgUnitResponse, so handlers for the two cannot be interchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateGroupTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Kept after the base call so the inherited error state exists before any member could
            ' read the results.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UpdateGroupTypeResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Reaching this cast means Error was Nothing and Cancelled was False when the
                ' guard ran.
                Return CType(Me.results(0),UpdateGroupTypeResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Group-type deletion likewise has its own DeleteGroupTypeResponse, distinct from the
    ''' DeleteOrgUnitResponse used by the four org-unit delete classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteGroupTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteGroupTypeResponse
            Get
                ' Skipping this call would hand back a possibly missing or stale reply on a failed
                ' delete instead of raising the failure.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DeleteGroupTypeResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for creating a group, exposing CreateGroupResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateGroupCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The cancelled flag is recorded by the base class and checked only when Result is read,
        ''' not here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CreateGroupResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing first element gives a Nothing CreateGroupResponse with no exception,
                ' so a handler must test for Nothing itself.
                Return CType(Me.results(0),CreateGroupResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for fetching a group. It shares GetGroupResponse with the by-code group lookup.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetGroupCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Every access runs the guard again, so reading Result twice on a cancelled call throws
        ''' twice.
        ''' </summary>
        Public ReadOnly Property Result() As GetGroupResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetGroupResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' By-code group lookup, identical in shape to the previous class and returning the same
    ''' GetGroupResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetGroupByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetGroupResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Only the class differs from the by-id lookup; the stored array must still hold a
                ' GetGroupResponse at index 0.
                Return CType(Me.results(0),GetGroupResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Group updates return the shared UpdateOrgUnitResponse, while group-type updates return
    ''' UpdateGroupTypeResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateGroupCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The field keeps the caller's array reference, not a snapshot of its contents.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UpdateOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The guard and cast are the same as in the other three UpdateOrgUnitResponse
                ' classes, so all four can share a handler that takes that type.
                Return CType(Me.results(0),UpdateOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Group deletion completion using the shared DeleteOrgUnitResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteGroupCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Example: Cancelled False, Error Nothing, results(0) Nothing gives a Nothing
                ' result. A non-null element of another response type throws InvalidCastException.
                Return CType(Me.results(0),DeleteOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for creating a section, exposing CreateSectionResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateSectionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No validation happens at construction; problems with the array show up only on the
            ' first read of Result.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CreateSectionResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast is the only type check on the reply, so whatever fills the array must
                ' supply a CreateSectionResponse at index 0.
                Return CType(Me.results(0),CreateSectionResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for fetching a section. It shares GetSectionResponse with the by-code section
    ''' lookup.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSectionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetSectionResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The singular GetSectionResponse here differs from GetSectionsResponse, which the
                ' child-sections class returns.
                Return CType(Me.results(0),GetSectionResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' By-code section lookup returning the same GetSectionResponse as the by-id class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSectionByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The property is read-only, so handlers cannot overwrite the reply they were given.
        ''' </summary>
        Public ReadOnly Property Result() As GetSectionResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetSectionResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Section updates also return the shared UpdateOrgUnitResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateSectionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UpdateOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Reached only after the guard passes, so an error raised by the call never
                ' reaches this cast.
                Return CType(Me.results(0),UpdateOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Section deletion completion using the shared DeleteOrgUnitResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteSectionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The result array, exception, flag and state are fixed at construction. Nothing in
            ' the class changes them afterwards.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DeleteOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for attaching a child org unit, exposing AddChildOrgUnitResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddChildOrgUnitCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As AddChildOrgUnitResponse
            Get
                ' Failure in the add call shows up here as an exception from the getter, not as a
                ' Nothing result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AddChildOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for detaching a child org unit, exposing RemoveChildOrgUnitResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RemoveChildOrgUnitCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As RemoveChildOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Uses the remove-specific response type. An AddChildOrgUnitResponse at index 0
                ' would throw InvalidCastException.
                Return CType(Me.results(0),RemoveChildOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing child org-unit type ids, with its own GetChildOrgUnitTypeIdsResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildOrgUnitTypeIdsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetChildOrgUnitTypeIdsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' This cast targets the type-ids response. It is not the GetOrgUnitIdsResponse
                ' that the child-ids and parent-ids classes use.
                Return CType(Me.results(0),GetChildOrgUnitTypeIdsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing child org-unit ids. It shares GetOrgUnitIdsResponse with the
    ''' parent-ids class, so both directions return the same response type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildOrgUnitIdsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetOrgUnitIdsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The guard-then-cast order is kept here too: an unsuccessful call never exposes
                ' the array contents.
                Return CType(Me.results(0),GetOrgUnitIdsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing parent org-unit ids, reusing GetOrgUnitIdsResponse from the child-ids
    ''' class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetParentOrgUnitIdsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetOrgUnitIdsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Since both id classes cast to the same type, one handler taking
                ' GetOrgUnitIdsResponse can serve the child and parent calls.
                Return CType(Me.results(0),GetOrgUnitIdsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing child groups. It shares GetGroupsResponse with the by-type variant.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildGroupsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetGroupsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The plural GetGroupsResponse differs from the single-group GetGroupResponse, so
                ' the two are not interchangeable at index 0.
                Return CType(Me.results(0),GetGroupsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Child groups filtered by type, returning the same GetGroupsResponse as the unfiltered class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildGroupsByTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetGroupsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The filtered and unfiltered lists produce one response type, so code reading
                ' Result need not know which call ran.
                Return CType(Me.results(0),GetGroupsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing child sections, exposing the plural GetSectionsResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildSectionsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetSectionsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing array reaches this line only if the guard passed, and then throws
                ' NullReferenceException on the index.
                Return CType(Me.results(0),GetSectionsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing child course offerings, exposing the plural
    ''' GetCourseOfferingsResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildCourseOfferingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetCourseOfferingsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The plural type differs from GetCourseOfferingResponse used by the
                ' single-offering lookups.
                Return CType(Me.results(0),GetCourseOfferingsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing child course templates, exposing GetCourseTemplatesResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildCourseTemplatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetCourseTemplatesResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' As in every class here, only index 0 is cast; the list itself lives inside the
                ' response object, not in the results array.
                Return CType(Me.results(0),GetCourseTemplatesResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing child departments, exposing GetDepartmentsResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildDepartmentsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetDepartmentsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' A cancelled request throws InvalidOperationException before this cast, even if a
                ' response object was already placed in the array.
                Return CType(Me.results(0),GetDepartmentsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing child semesters, exposing GetSemestersResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildSemestersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetSemestersResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The getter does no caching or copying and returns the object held in the array.
                Return CType(Me.results(0),GetSemestersResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing child custom org units. It shares GetCustomOrgUnitsResponse with the
    ''' by-type variant.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildCustomOrgUnitsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetCustomOrgUnitsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The same response type serves the filtered and unfiltered custom org-unit lists.
                Return CType(Me.results(0),GetCustomOrgUnitsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' By-type variant of the custom org-unit listing, identical in shape to the previous class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildCustomOrgUnitsByTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetCustomOrgUnitsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Because the response type is shared, a change to GetCustomOrgUnitsResponse
                ' affects both listing classes.
                Return CType(Me.results(0),GetCustomOrgUnitsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for listing all child org units. It exposes GetChildOrgUnitsResponse, which is
    ''' separate from GetOrgUnitIdsResponse returned by the id-only listing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetChildOrgUnitsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetChildOrgUnitsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Expects the full child-org-units response. An ids response at index 0 would
                ' throw InvalidCastException.
                Return CType(Me.results(0),GetChildOrgUnitsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for LinkCourseOfferingToNavbar, exposing LinkCourseOfferingToNavbarResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LinkCourseOfferingToNavbarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LinkCourseOfferingToNavbarResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Reading Result is the only way to observe whether the link call succeeded,
                ' because the getter rethrows any recorded error.
                Return CType(Me.results(0),LinkCourseOfferingToNavbarResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for LinkCourseOfferingToHomepage, exposing its own
    ''' LinkCourseOfferingToHomepageResponse rather than the navbar type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LinkCourseOfferingToHomepageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LinkCourseOfferingToHomepageResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Each link operation has a distinct response type, so the navbar and homepage
                ' replies cannot stand in for each other here.
                Return CType(Me.results(0),LinkCourseOfferingToHomepageResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for setting course-offering colors, exposing SetCourseOfferingColorsResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SetCourseOfferingColorsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SetCourseOfferingColorsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' As elsewhere, a Nothing reply element passes the cast and returns Nothing.
                Return CType(Me.results(0),SetCourseOfferingColorsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion for configuring course-offering appearance, exposing
    ''' ConfigureCourseOfferingAppearanceResponse and following the same store, guard and cast
    ''' sequence as every other class here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConfigureCourseOfferingAppearanceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ConfigureCourseOfferingAppearanceResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The last cast in the set; it keeps the same index-0 and exact-type requirement
                ' that all the Result getters share.
                Return CType(Me.results(0),ConfigureCourseOfferingAppearanceResponse)
            End Get
        End Property
    End Class
    
End Namespace
