' Collects the string constants for connector types and for the field keys that xeaConnector reads
' and writes. It also holds the array of accepted types that isValidConnectorType checks against;
' the class exposes only shared members and cannot be instantiated.
Namespace xeaObject


Public Class xeaConnectorDefinitions

    Public Const cConnector As String = "connector."
    ''' <summary>
    ''' Length of cConnector: "connector." is nine letters plus the dot, giving 10.
    ''' </summary>
    Public Const cConnectorLength As Integer = 10

    ''' <summary>
    ''' Type names spelled exactly as connector Type strings; since checks against them are exact,
    ''' spelling such as "Realisation" must be kept as is.
    ''' </summary>
    Public Const cctAssociation As String = "Association"

    Public Const cctAbstraction As String = "Abstraction"

    Public Const cctAggregation As String = "Aggregation"

    Public Const cctAssembly As String = "Assembly"

    Public Const cctCollaboration As String = "Collaboration"

    Public Const cctCommunicationPath As String = "CommunicationPath"

    Public Const cctConnector As String = "Connector"

    Public Const cctControlFlow As String = "ControlFlow"

    Public Const cctDelegate As String = "Delegate"

    Public Const cctDependency As String = "Dependency"

    Public Const cctDeployment As String = "Deployment"

    Public Const cctERLink As String = "ERLink"

    Public Const cctExtension As String = "Extension"

    Public Const cctGeneralization As String = "Generalization"

    Public Const cctInformationFlow As String = "InformationFlow"

    Public Const cctInstantiation As String = "Instantiation"

    Public Const cctInterruptFlow As String = "InterruptFlow"

    Public Const cctManifest As String = "Manifest"

    Public Const cctNesting As String = "Nesting"

    Public Const cctNoteLink As String = "NoteLink"

    Public Const cctObjectFlow As String = "ObjectFlow"

    Public Const cctPackage As String = "Package"

    Public Const cctProtocolConformance As String = "ProtocolConformance"

    Public Const cctProtocolTransition As String = "ProtocolTransition"

    Public Const cctRealisation As String = "Realisation"

    Public Const cctSequence As String = "Sequence"

    Public Const cctStateFlow As String = "StateFlow"

    Public Const cctSubstitution As String = "Substitution"

    Public Const cctUsage As String = "Usage"

    Public Const cctUseCase As String = "UseCase"

    ''' <summary>
    ''' These six equal the Case labels that xeaConnector.setValue and getValue accept; a key not
    ''' listed there is logged on set and reads as empty.
    ''' </summary>
    Public Const ccAlias As String = "connector.Alias"
    Public Const ccDirection As String = "connector.Direction"
    Public Const ccName As String = "connector.Name"
    Public Const ccNotes As String = "connector.Notes"
    Public Const ccStereotype As String = "connector.Stereotype"
    Public Const ccType As String = "connector.Type"


    ''' <summary>
    ''' These keys have no dot after "connector", so they do not begin with cConnector.
    ''' </summary>
    Public Const ccID As String = "connectorID"
    Public Const ccGUID As String = "connectorGUID"
    Public Const ccObjectType As String = "connectorObjectType"
    Public Const ccMetaType As String = "connectorMetaType"

    Friend Const ccTaggedValues As String = "connector.TaggedValues"

    ''' <summary>
    ''' Lists every cct constant above once, in alphabetical rather than declaration order; a new
    ''' type needs both a constant and an entry here to pass isValidConnectorType.
    ''' </summary>
    Public Shared validConnectorTypes() As String = New String() {cctAbstraction, cctAggregation, cctAssembly, cctAssociation, cctCollaboration, cctCommunicationPath, cctConnector,
                                                        cctControlFlow, cctDelegate, cctDependency, cctDeployment, cctERLink, cctExtension, cctGeneralization,
                                                        cctInformationFlow, cctInstantiation, cctInterruptFlow, cctManifest, cctNesting, cctNoteLink, cctObjectFlow,
                                                        cctPackage, cctProtocolConformance, cctProtocolTransition, cctRealisation,
                                                        cctSequence, cctStateFlow, cctSubstitution, cctUsage, cctUseCase}

    ''' <summary>
    ''' Private so the class is used only through its shared constants and array.
    ''' </summary>
    Private Sub New()   ''no instances allowed
    End Sub
End Class
End Namespace
