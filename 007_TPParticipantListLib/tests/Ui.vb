Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the dialogs the way a user would: runs a test on an STA thread, reaches the forms'
''' controls and handlers, and answers the modal windows they open (message boxes, input boxes,
''' file dialogs) from a timer that ticks inside their modal loops.
''' </summary>
Friend Class Ui
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static

    ''' <summary>The texts of the message boxes shown, in order.</summary>
    Public Shared Messages As New List(Of String)
    ''' <summary>Answers a modal form; returns True when it handled it.</summary>
    Public Shared Answer As Func(Of Form, Boolean)
    ''' <summary>The button a message box is closed with, when Answer leaves it alone.</summary>
    Public Shared MessageResult As DialogResult = DialogResult.Yes

    Private Shared WithEvents Ticker As System.Windows.Forms.Timer

    Public Shared Sub Run(ByVal body As Action)
        Dim oError As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    Messages.Clear()
                                    Answer = Nothing
                                    MessageResult = DialogResult.Yes
                                    Ticker = New System.Windows.Forms.Timer With {.Interval = 50}
                                    Ticker.Start()
                                    body()
                                Catch ex As Exception
                                    oError = ex
                                Finally
                                    Ticker.Stop()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                        f.Dispose()
                                    Next
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        If oError IsNot Nothing Then Throw New Exception(oError.ToString)
    End Sub

    Private Shared Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Not f.Visible OrElse Not f.Modal OrElse f.Tag Is "answered" Then Continue For
            If f.GetType.Name = "MessageBoxForm" Then
                f.Tag = "answered"
                Messages.Add(CStr(GetValue(f, "msgbox_text")))
                If Answer Is Nothing OrElse Not Answer(f) Then
                    Dim buttons As MessageBoxButtons = GetValue(f, "msgbox_buttons")
                    f.DialogResult = If(buttons = MessageBoxButtons.OK, DialogResult.OK, MessageResult)
                End If
            ElseIf Answer IsNot Nothing AndAlso Answer(f) Then
                f.Tag = "answered"
            End If
        Next
    End Sub

    ''' <summary>Picks a file in the open/save dialog: Mono's dialog form, its file name box and button.</summary>
    Public Shared Function PickFile(ByVal f As Form, ByVal path As String) As Boolean
        If f.GetType.Name <> "DialogForm" OrElse TypeOf GetValue(f, "owner") IsNot FileDialog Then Return False
        Dim oDialog As Object = GetValue(f, "owner")
        CType(GetValue(oDialog, "fileNameComboBox"), ComboBox).Text = path
        CType(GetValue(oDialog, "openSaveButton"), Button).PerformClick()
        Return True
    End Function

    ''' <summary>Answers VB's InputBox (a plain form with a text box and OK) with a text.</summary>
    Public Shared Function TypeInput(ByVal f As Form, ByVal text As String) As Boolean
        If f.GetType IsNot GetType(Form) Then Return False
        f.Controls.OfType(Of TextBox).Single.Text = text
        f.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
        Return True
    End Function

    ''' <summary>A field or WithEvents control of an object, public or not.</summary>
    Public Shared Function GetValue(ByVal o As Object, ByVal name As String) As Object
        Dim t As Type = If(TypeOf o Is Type, CType(o, Type), o.GetType)
        While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing AndAlso p.GetIndexParameters.Length = 0 Then Return p.GetValue(If(TypeOf o Is Type, Nothing, o), Nothing)
            Dim fi As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If fi IsNot Nothing Then Return fi.GetValue(If(TypeOf o Is Type, Nothing, o))
            t = t.BaseType
        End While
        Throw New MissingMemberException(o.GetType.Name, name)
    End Function

    Public Shared Function Ctl(Of T)(ByVal o As Object, ByVal name As String) As T
        Return CType(GetValue(o, name), T)
    End Function

    ''' <summary>Calls a method (a handler) of an object, public or not.</summary>
    Public Shared Function Invoke(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim t As Type = If(TypeOf o Is Type, CType(o, Type), o.GetType)
        While t IsNot Nothing
            For Each m As MethodInfo In t.GetMethods(Flags Or BindingFlags.DeclaredOnly)
                If m.Name = name AndAlso m.GetParameters.Length = args.Length Then
                    Try
                        Return m.Invoke(If(TypeOf o Is Type, Nothing, o), args)
                    Catch ex As TargetInvocationException
                        Throw ex.InnerException
                    End Try
                End If
            Next
            t = t.BaseType
        End While
        Throw New MissingMethodException(o.GetType.Name, name)
    End Function

    ''' <summary>Clicks a handler that takes (sender, EventArgs).</summary>
    Public Shared Sub Click(ByVal o As Object, ByVal handler As String, Optional ByVal sender As Object = Nothing)
        Invoke(o, handler, If(sender, o), EventArgs.Empty)
    End Sub

    ''' <summary>Lets the message loop run for a while.</summary>
    Public Shared Sub Pump(Optional ByVal ms As Integer = 200)
        Dim until As Date = Now.AddMilliseconds(ms)
        While Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub
End Class
