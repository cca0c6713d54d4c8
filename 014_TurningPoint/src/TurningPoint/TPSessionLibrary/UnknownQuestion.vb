Namespace TurningPoint.TPSessionLibrary
''' <summary>
''' Stands in for any question type this library cannot interpret. It keeps the loaded XML so that
''' saving writes it back as it was read, and it takes no results, scores or responses.
''' </summary>
Public Class UnknownQuestion
    Inherits TPQuestion

#Region "Declares"

    Private oData As Xml.XmlNode

#End Region
#Region "New"

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="oParent">Required session parent.</param>
    Public Sub New(ByVal oParent As TPSession)
        MyBase.New(oParent)
    End Sub

#End Region
#Region "Properties"

    ''' <summary>
    ''' Type of question, <see cref="eQuestionType">eQuestionType</see>
    ''' </summary>
    ''' <value>Unknown</value>
    ''' <returns>eQuestionType.Unknown</returns>
    ''' <remarks>
    ''' Always returns eQuestionType.Unknown.<para/>
    ''' Read-only property.
    ''' </remarks>
    Public Overrides ReadOnly Property TPQuestionType() As eQuestionType
        Get
            Return eQuestionType.Unknown
        End Get
    End Property
#End Region
#Region "Methods"
#Region "Results"

    ''' <summary>
    ''' Gets the results of the question.
    ''' </summary>
    ''' <param name="oList">Collection of participants.</param>
    ''' <returns><see cref="TPResults">TPResults</see></returns>
    ''' <remarks>
    ''' Unknown questions do not have results.
    ''' </remarks>
    Public Overloads Overrides Function GetResults(ByVal oList As System.Collections.Generic.ICollection(Of TPSessionLibrary.TPParticipant)) As TPResults
        Return Nothing
    End Function
    ''' <summary>
    ''' Gets the results of the question.
    ''' </summary>
    ''' <returns><see cref="TPResults">TPResults</see></returns>
    ''' <remarks>
    ''' Unknown questions do not have results.
    ''' </remarks>
    Public Overloads Overrides Function GetResults() As TPResults
        Return Nothing
    End Function
    ''' <summary>
    ''' Calculates the score for a response.
    ''' </summary>
    ''' <param name="Response">A valid, existing <see cref="TPResponse">TPResponse</see>.</param>
    ''' <returns>Double - 0.0</returns>
    ''' <remarks>
    ''' Unknown questions cannot be scored.
    ''' </remarks>
    Public Overrides Function Score(ByVal Response As TPResponse) As Double
        Return 0.0
    End Function

#End Region
#Region "File I/O"

    ''' <summary>
    ''' Loads a question from an xml node.
    ''' </summary>
    ''' <param name="oNode">The affected node.</param>
    ''' <remarks>
    ''' Keeps the node as it is, so that it can be written back unchanged.
    ''' </remarks>
    Public Overrides Sub Load(ByVal oNode As System.Xml.XmlNode)
        ' Only the node reference is kept. Load must run before Save, because Save imports this
        ' node.
        oData = oNode
    End Sub
    ''' <summary>
    ''' Saves the question values to an xml node.
    ''' </summary>
    ''' <param name="oNode">The affected node.</param>
    ''' <remarks>
    ''' Replaces the passed node with the node that was loaded.
    ''' </remarks>
    Public Overrides Sub Save(ByVal oNode As System.Xml.XmlElement)
        ' ImportNode makes a deep copy because the kept node may belong to another document. The
        ' copy is appended while the passed node still has its parent; removing the node first
        ' would leave ParentNode as Nothing. The copy becomes the parent's last child, so it does
        ' not take the passed node's position.
        oNode.ParentNode.AppendChild(oNode.OwnerDocument.ImportNode(oData, True))
        oNode.ParentNode.RemoveChild(oNode)
    End Sub
#End Region
#Region "Response Management"
    ''' <summary>
    ''' Adds a response to the question.
    ''' </summary>
    ''' <param name="DeviceID">The Device serial number.</param>
    ''' <param name="Response">The response.</param>
    ''' <param name="TimeStamp">The time the response is first recorded.</param>
    ''' <returns>
    ''' Always Nothing.
    ''' </returns>
    ''' <remarks>
    ''' Unknown questions do not record responses. <para/>
    ''' <para/>
    ''' Sets the question to "Asked".
    ''' </remarks>
    Public Overrides Function AddResponse(ByVal DeviceID As String,
                                          ByVal Response As String, ByVal TimeStamp As Date) As TPResponse
        ' The question still counts as asked, even though the response is dropped.
        Asked = True
        Return Nothing
    End Function


#End Region
#End Region


End Class
End Namespace
