' Lets the property grid edit a Corners flags value through a drop-down list with one checkbox per
' corner. EditValue ticks each box from the current bits, shows the list and waits until it
' closes, then rebuilds the value by OR-ing the checked names together.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms.Design

Namespace TurningPoint
Public Class TPButtonRoundCornersEditor
    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        ' Anything that is not a Corners is passed back unchanged. The same happens when no editor
        ' service is available.
        If Not TypeOf value Is Corners Then Return value
        If provider Is Nothing Then Return value

        Dim editorService As IWindowsFormsEditorService = provider.GetService(GetType(IWindowsFormsEditorService))
        If editorService Is Nothing Then Return value

        ' Starts at zero, so unticking every box returns an empty value.
        Dim c As Corners = Nothing
        Dim editor = New CheckedListBox
        editor.BorderStyle = BorderStyle.None
        editor.CheckOnClick = True
        ' Each box starts ticked when that corner bit is already set in the value being edited.
        editor.Items.Add("TopLeft", (DirectCast(value, Corners) And Corners.TopLeft) = Corners.TopLeft)
        editor.Items.Add("TopRight", (DirectCast(value, Corners) And Corners.TopRight) = Corners.TopRight)
        editor.Items.Add("BottomLeft", (DirectCast(value, Corners) And Corners.BottomLeft) = Corners.BottomLeft)
        editor.Items.Add("BottomRight", (DirectCast(value, Corners) And Corners.BottomRight) = Corners.BottomRight)
        ' Blocks until the user closes the drop-down, so the ticks are read only after editing
        ' ends.
        editorService.DropDownControl(editor)

        For Each l In editor.CheckedItems
            ' Parses each item's text as a member name, so the four strings above must match
            ' Corners members exactly. For example, TopLeft and BottomRight ticked give TopLeft Or
            ' BottomRight.
            c = c Or CType([Enum].Parse(GetType(Corners), l.ToString), Corners)
        Next

        editor.Dispose()
        editorService.CloseDropDown()

        Return c
    End Function
End Class
End Namespace
