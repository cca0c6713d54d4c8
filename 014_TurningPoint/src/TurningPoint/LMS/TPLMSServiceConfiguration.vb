' Defines plain data holders for an LMS description, a gradebook column and an email report. It
' also defines the registry that builds LMS descriptors from an embedded XML resource and creates
' adapters for them. TPLMSServiceConfiguration loads the resource in its constructor and parses
' descriptor entries into LMSDescriptor objects the first time descriptors is read. Its
' getLMSService creates an adapter by reflection from a descriptor's Service string and caches it
' under the descriptor's Name. TPLMSServiceManager hands out one shared TPLMSService, which
' reaches this registry through the Config module.
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports TurningPoint.LMS.API
Imports TurningPoint.LMS.Services

Namespace TurningPoint.LMS
    ''' <summary>
    ''' LMS descriptor that contains information about the LMS 
    ''' and which service adapter should be instantiated.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LMSDescriptor
        Implements ILMSDescriptor

        Private lmsName As String
        Private lmsVersion As String
        Private lmsDescription As String
        ''' <summary>
        ''' Holds a type name relative to the TurningPoint namespace; getLMSService adds the
        ''' "TurningPoint." prefix to it when creating the adapter.
        ''' </summary>
        Private lmsService As String
        Private lmsId As String
        ''' <summary>
        ''' The XML parser never sets UserName, Password or AllowInvalidSSL, so they stay Nothing or
        ''' False until a caller assigns them.
        ''' </summary>
        Private lmsUserName As String
        Private lmsPassword As String
        Private lmsUrl As String
        ''' <summary>
        ''' Comes from the URL element's allowChange attribute, and is True when either that
        ''' attribute or the URL element is absent.
        ''' </summary>
        Private lmsChangeUrl As Boolean
        ''' <summary>
        ''' Backs LanguageID. It is filled from the optional Language element and is Nothing when
        ''' that element is absent.
        ''' </summary>
        Private lmsLanguageExt As String
        Private lmsAllowInvalidSSL As Boolean

        ''' <summary>
        ''' Constructor of the LMS Instance
        ''' </summary>
        ''' <param name="lmsId">id of the LMS </param>
        ''' <param name="lmsName">name of the LMS</param>
        ''' <param name="lmsVersion">current LMS version</param>
        ''' <param name="description">LMS Description</param>
        ''' <param name="service">Which service adapter to use</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal lmsId As String, ByVal lmsName As String, ByVal lmsVersion As String, ByVal description As String, ByVal service As String)
            ' URL, CanChangeURL and LanguageID are not constructor arguments; the parser sets them
            ' as properties right after construction.
            Me.lmsDescription = description
            Me.lmsId = lmsId
            Me.lmsName = lmsName
            Me.lmsVersion = lmsVersion
            Me.lmsService = service
        End Sub

        Public Property Description() As String Implements ILMSDescriptor.Description
            Get
                Return lmsDescription
            End Get
            Set(ByVal value As String)
                lmsDescription = value
            End Set
        End Property
        Public Property Id() As String Implements ILMSDescriptor.Id
            Get
                Return lmsId
            End Get
            Set(ByVal value As String)
                lmsId = value
            End Set
        End Property

        Public Property Service() As String Implements ILMSDescriptor.Service
            Get
                Return lmsService
            End Get
            Set(ByVal value As String)
                lmsService = value
            End Set
        End Property

        Public Property Name() As String Implements ILMSDescriptor.Name
            Get
                Return lmsName
            End Get
            Set(ByVal value As String)
                lmsName = value
            End Set
        End Property

        Public Property Version() As String Implements ILMSDescriptor.Version
            Get
                Return lmsVersion
            End Get
            Set(ByVal value As String)
                lmsVersion = value
            End Set
        End Property
        Public Property UserName() As String Implements ILMSDescriptor.UserName
            Get
                Return lmsUserName
            End Get
            Set(ByVal value As String)
                lmsUserName = value
            End Set
        End Property
        Public Property Password() As String Implements ILMSDescriptor.Password
            Get
                Return lmsPassword
            End Get
            Set(ByVal value As String)
                lmsPassword = value
            End Set
        End Property

        Public Property URL() As String Implements ILMSDescriptor.URL
            Get
                Return lmsUrl
            End Get
            Set(ByVal value As String)
                lmsUrl = value
            End Set
        End Property

        Public Property CanChangeURL() As Boolean Implements ILMSDescriptor.CanChangeURL
            Get
                Return lmsChangeUrl
            End Get
            Set(ByVal value As Boolean)
                lmsChangeUrl = value
            End Set
        End Property

        Public Property LanguageID() As String Implements ILMSDescriptor.LanguageID
            Get
                Return lmsLanguageExt
            End Get
            Set(ByVal value As String)
                lmsLanguageExt = value
            End Set
        End Property

        Public Property AllowInvalidSSL() As Boolean Implements ILMSDescriptor.AllowInvalidSSL
            Get
                Return lmsAllowInvalidSSL
            End Get
            Set(ByVal value As Boolean)
                lmsAllowInvalidSSL = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Describes a field/column in the gradebook
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LMSGradebookDescriptor
        Implements ILMSGradebookDescriptor

        Private eName As String
        ''' <summary>
        ''' The maximum value is kept as text, exactly as given, with no numeric parsing.
        ''' </summary>
        Private mValue As String
        Private sId As String
        ''' <summary>
        ''' Creates a new Gradebook Descriptor
        ''' </summary>
        ''' <param name="name">name of the field</param>
        ''' <param name="maxValue">max value of the field</param>
        ''' <param name="id">id of the field</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal name As String, ByVal maxValue As String, Optional ByVal id As String = Nothing)
            Me.eName = name
            Me.mValue = maxValue
            ' id is optional and stays Nothing when the caller omits it.
            Me.sId = id
        End Sub

        Public Property EntryName() As String Implements ILMSGradebookDescriptor.EntryName
            Get
                Return eName
            End Get
            Set(ByVal value As String)
                eName = value
            End Set
        End Property

        Public Property MaximumValue() As String Implements ILMSGradebookDescriptor.MaximumValue
            Get
                Return mValue
            End Get
            Set(ByVal value As String)
                mValue = value
            End Set
        End Property

        Public Property EntryID() As String Implements ILMSGradebookDescriptor.EntryID
            Get
                Return sId
            End Get
            Set(ByVal value As String)
                sId = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Returning EntryName makes the descriptor show as its name wherever it is turned into
            ' text; the result is Nothing when EntryName is Nothing.
            Return EntryName
        End Function
    End Class

    ''' <summary>
    ''' Describes a Email 
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LMSReportDescriptor
        Implements ILMSReportDescriptor
        ''' <summary>
        ''' These empty-string defaults last only until the constructor runs. Passing Nothing to the
        ''' constructor replaces them with Nothing.
        ''' </summary>
        Private header As String = ""
        Private footer As String = ""
        Private from As String = ""
        ''' <summary>
        ''' Builds a new Report Descriptor
        ''' </summary>
        ''' <param name="from">from address</param>
        ''' <param name="header">email header</param>
        ''' <param name="footer">email footer</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal from As String, ByVal header As String, ByVal footer As String)
            Me.from = from
            Me.header = header
            Me.footer = footer
        End Sub

        Public Property EmailFooter() As String Implements ILMSReportDescriptor.EmailFooter
            Get
                Return footer
            End Get
            Set(ByVal value As String)
                footer = value
            End Set
        End Property

        Public Property EmailFrom() As String Implements ILMSReportDescriptor.EmailFrom
            Get
                Return from
            End Get
            Set(ByVal value As String)
                from = value
            End Set
        End Property

        Public Property EmailHeader() As String Implements ILMSReportDescriptor.EmailHeader
            Get
                Return header
            End Get
            Set(ByVal value As String)
                header = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Holds the LMS integration settings that are loaded from the embedded lms_properties.xml
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TPLMSServiceConfiguration
        ''' <summary>
        ''' Both XPath expressions start with //, which searches the whole document. The second is
        ''' applied to rootNode but still matches LMS_Descriptor elements anywhere, not only those
        ''' under that root.
        ''' </summary>
        Const LMS_SERVICE_DESCRIPTORS_TAG As String = "//LMS_Descriptors"
        Const LMS_SERVICE_DESCRIPTOR_TAG As String = "//LMS_Descriptor"
        Const LMS_SERVICE_DESCRIPTOR_NAME_TAG As String = "Name"
        Const LMS_SERVICE_DESCRIPTOR_DESC_TAG As String = "Description"
        ''' <summary>
        ''' id and service are read as attributes of each LMS_Descriptor. Name, Description,
        ''' Version, URL and Language are read as child elements.
        ''' </summary>
        Const LMS_SERVICE_DESCRIPTOR_ID_TAG As String = "id"
        Const LMS_SERVICE_DESCRIPTOR_SERVICE_TAG As String = "service"
        Const LMS_SERVICE_DESCRIPTOR_VERSION_TAG As String = "Version"
        Const LMS_SERVICE_DESCRIPTOR_URL_TAG As String = "URL"
        ''' <summary>
        ''' This is an attribute of the URL element and is selected relative to that element, not
        ''' the descriptor.
        ''' </summary>
        Const LMS_SERVICE_DESCRIPTOR_URL_CHANGE_TAG As String = "@allowChange"
        Const LMS_SERVICE_DESCRIPTOR_LANG_TAG As String = "Language"

        ''' <summary>
        ''' mDescriptors stays Nothing until descriptors is first read. mServices maps an LMS Name
        ''' to the adapter already created for it.
        ''' </summary>
        Private mDescriptors As List(Of ILMSDescriptor)
        Private mServices As New Dictionary(Of String, ILMSServiceAdapter)
        Private mConfig As XmlDocument

        Public Sub New()
            ' mConfig is always Nothing at this point, so every construction loads the resource;
            ' Config.Registry constructs this class only once.
            If mConfig Is Nothing Then
                mConfig = New XmlDocument
                ' GetCallingAssembly returns the assembly whose code invoked this constructor, so
                ' the resource must be embedded there as TurningPoint.lms_properties.xml. If it is
                ' missing, the stream is Nothing and loading throws.
                Dim callingAssembly As Assembly = Assembly.GetCallingAssembly
                Using myStream As Stream = callingAssembly.GetManifestResourceStream("TurningPoint.lms_properties.xml")
                    mConfig.Load(myStream)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' returns the LMS descriptors as configured in lms_properties.xml
        ''' </summary>
        ''' <value>current list of LMS descriptors</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property descriptors() As List(Of ILMSDescriptor)
            Get
                ' Parsed on the first read and cached; later reads return the same list without
                ' reading the XML again.
                If mDescriptors Is Nothing Then
                    mDescriptors = New List(Of ILMSDescriptor)
                    Dim descriptor As XmlElement
                    Dim name As String
                    Dim desc As String
                    Dim id As String
                    Dim service As String
                    Dim version As String
                    Dim url As String
                    Dim allowChange As Boolean
                    Dim languageId As String

                    ' SelectSingleNode returns the first match in the document. If there is none,
                    ' rootNode is Nothing and the next line fails.
                    Dim rootNode As XmlElement = mConfig.SelectSingleNode(LMS_SERVICE_DESCRIPTORS_TAG)
                    Dim descriptorsNodes As XmlNodeList = rootNode.SelectNodes(LMS_SERVICE_DESCRIPTOR_TAG)
                    For Each descriptor In descriptorsNodes
                        ' Name, Description and Version are required: if one is missing,
                        ' SelectSingleNode returns Nothing and reading InnerText throws. Missing
                        ' id or service attributes come back from GetAttribute as empty strings.
                        name = descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_NAME_TAG).InnerText
                        desc = descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_DESC_TAG).InnerText
                        id = descriptor.GetAttribute(LMS_SERVICE_DESCRIPTOR_ID_TAG)
                        service = descriptor.GetAttribute(LMS_SERVICE_DESCRIPTOR_SERVICE_TAG)
                        version = descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_VERSION_TAG).InnerText
                        ' allowChange is reset to True for each entry, so only an explicit
                        ' attribute can turn it off. A URL element with allowChange set to false
                        ' gives CanChangeURL False. A URL element without the attribute gives
                        ' True. No URL element at all gives URL Nothing and CanChangeURL True.
                        allowChange = True
                        Dim urlNode As XmlElement = descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_URL_TAG)
                        If urlNode IsNot Nothing Then
                            url = urlNode.InnerText
                            Dim allowChangeAttribute As XmlAttribute = urlNode.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_URL_CHANGE_TAG)
                            If allowChangeAttribute IsNot Nothing Then
                                ' Compares the attribute text with "true"; other values such as
                                ' "no" or "0" give False.
                                allowChange = ("true" = allowChangeAttribute.InnerText)
                            End If
                        Else
                            url = Nothing
                        End If
                        ' Declared as Object, so InnerText is resolved late-bound at run time. The
                        ' value is Nothing when the optional Language element is absent.
                        Dim languageNode As Object = descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_LANG_TAG)
                        If languageNode Is Nothing Then
                            languageId = Nothing
                        Else
                            languageId = languageNode.InnerText
                        End If
                        ' Descriptors are added in document order, and getAvailableTemplates hands
                        ' them to callers in that order.
                        Dim d As New LMSDescriptor(id, name, version, desc, service)
                        d.URL = url
                        d.CanChangeURL = allowChange
                        d.LanguageID = languageId

                        mDescriptors.Add(d)
                    Next
                End If
                Return mDescriptors
            End Get
        End Property

        ''' <summary>
        ''' returns an LMS service for the given LMS descriptor
        ''' </summary>
        ''' <param name="lms">current LMS descriptor</param>
        ''' <returns>LMS Service Adapter</returns>
        ''' <remarks></remarks>
        Public Function getLMSService(ByVal lms As ILMSDescriptor) As ILMSServiceAdapter
            Dim adapter As ILMSServiceAdapter = Nothing
            ' A Nothing descriptor or Name gives Nothing instead of an error; TPLMSService's data
            ' methods then turn that into a not-found error.
            If lms Is Nothing OrElse lms.Name Is Nothing Then
                Return Nothing
            End If
            ' The cache key is Name, not Id or Service. Two descriptors with the same Name
            ' therefore share whichever adapter was created first, even if their Service values
            ' differ.
            If mServices.ContainsKey(lms.Name) Then
                adapter = mServices.Item(lms.Name)
            End If
            If adapter Is Nothing Then
                Try
                    ' The adapter type is looked up in the assembly that contains this code, and
                    ' created through its parameterless constructor. For example, a Service value
                    ' X is created as type TurningPoint.X.
                    Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                    ' CreateInstance returns Nothing when no such type exists. A type that does
                    ' not implement ILMSServiceAdapter fails the conversion, and the Catch
                    ' swallows that error. Both cases leave adapter as Nothing.
                    adapter = assembly.CreateInstance("TurningPoint." + lms.Service)
                    If adapter IsNot Nothing Then
                        ' Only successful creations are cached, so a failed lookup is tried again
                        ' on every call.
                        mServices.Add(lms.Name, adapter)
                    End If
                Catch ex As System.Exception
                End Try
            End If
            Return adapter
        End Function

    End Class


    ''' <summary>
    ''' Hands out one TPLMSService that is shared across the process and created on the first
    ''' request.
    ''' </summary>
    Public Class TPLMSServiceManager
        Private Shared instance As ILMSService
        ''' <summary>
        ''' Returns an instance of the LMS service
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function getTPLMSServiceInstance() As ILMSService
            If instance Is Nothing Then
                instance = New TPLMSService
            End If
            Return instance
        End Function
    End Class

End Namespace
