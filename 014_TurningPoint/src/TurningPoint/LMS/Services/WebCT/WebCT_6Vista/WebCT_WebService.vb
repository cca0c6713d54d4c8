Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace TurningPoint.LMS.Services.WebCT.WebCT_6Vista

    ''' <summary>
    ''' SOAP-encoded type in the GradeBook namespace. It pairs a column ID with a textual value.
    ''' </summary>
    <System.Xml.Serialization.SoapTypeAttribute("ColumnValue", "http://www.webct.com/vista/sdk/gradebookv1p0")> _
    Public Class ColumnValue

        Public columnId As Long
        Public value As String

        Public Sub New()
            MyBase.New()
        End Sub

    End Class

    ''' <summary>
    ''' One gradebook cell for setMemberValues. addGrades fills memberId from getSectionStudentIDs
    ''' and sectionColumnId from the column that createColumn returned. It sends the value as text.
    ''' </summary>
    <System.Xml.Serialization.SoapTypeAttribute("MemberAttrValueVO", "http://www.webct.com/vista/sdk/gradebookv1p0")> _
    Public Class MemberAttrValueVO

        Public exportStatus As String

        Public id As Long

        Public overrideValue As String

        Public updateDate As Date

        Public label As String

        Public memberId As Long

        Public value As String

        Public sectionColumnId As Long

        Public Sub New()
            MyBase.New()
        End Sub

    End Class

    ''' <summary>
    ''' Column definition sent to createColumn. The server's returned copy supplies the id that
    ''' later cells reference. maxValue comes from the gradebook descriptor, and type "Num" marks a
    ''' numeric column.
    ''' </summary>
    <System.Xml.Serialization.SoapTypeAttribute("SectionColumnVO", "http://www.webct.com/vista/sdk/gradebookv1p0")> _
    Public Class SectionColumnVO

        Public sortAscending As Boolean

        Public [overridable] As Boolean

        Public letterGradeScheme As String

        Public conversionTypes() As String

        Public learningActivityId As Long

        Public type As String

        Public formulaUpdateDate As Date

        Public released As Boolean

        Public histogramReleased As Boolean

        Public gradeFormula As String

        Public sourceId As String

        Public label As String

        Public alignment As Integer

        Public isAllowedForEdit As Boolean

        Public sourceColumnIdForLetterGrade As Integer

        Public meanReleased As Boolean

        Public id As Long

        Public gradeColumn As Boolean

        Public source As String

        Public selectionList As String

        Public editable As Boolean

        Public mandatory As Boolean

        Public decimalScale As Integer

        ''' <summary>
        ''' addGrades sets this from gradebookInfo.MaximumValue, so the column's maximum follows the
        ''' descriptor.
        ''' </summary>
        Public maxValue As Double

        Public inherited As Boolean

        Public sectionBookId As Long

        Public Sub New()
            MyBase.New()
        End Sub

    End Class

End Namespace
