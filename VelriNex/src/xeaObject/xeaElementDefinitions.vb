' Gathers, as constants, the fixed strings used to talk about Enterprise Architect model content.
' These cover element type names, visibility and priority words, "element."-prefixed keys for
' element fields and collections, and a few markers such as the no-MDG label. Shared arrays group
' subsets of these into lists of accepted values, so checking a value means an exact string
' lookup. The class has only a private constructor, so there is no instance state and every member
' is reached through the class name. The tagged-value listing in this namespace compares its MDG
' argument to cNOMDG to choose between a direct database query and the MDG stereotype definitions.
Namespace xeaObject
    ''' <summary>
    ''' Enterprise Architect element type definitions
    ''' </summary>
    Public Class xeaElementDefinitions
        ''' <summary>
        ''' Type names are plain strings and must match element type text exactly, with no mapping
        ''' between spelling variants; cftPackage also has the same text as cvPackage, so the text
        ''' alone cannot tell a type from a visibility.
        ''' </summary>
        Public Const cftPackage As String = "Package"
        Public Const cftAction As String = "Action"
        Public Const cftActivity As String = "Activity"
        Public Const cftActivityPartition As String = "ActivityPartition"
        Public Const cftActivityRegion As String = "ActivityRegion"                '5.0 (Update)
        Public Const cftActor As String = "Actor"
        Public Const cftArtifact As String = "Artifact"
        Public Const cftAssociation As String = "Association"                      '5.1 (Check)
        Public Const cftBoundary As String = "Boundary"                            '5.2 (Update)
        Public Const cftChange As String = "Change"
        Public Const cftClass As String = "Class"
        Public Const cftCollaboration As String = "Collaboration"                  '5.2 (update)
        Public Const cftComponent As String = "Component"
        Public Const cftConstraint As String = "Constraint"                        '5.0 (Update)
        Public Const cftDataStore As String = "DataStore"
        Public Const cftDataType As String = "DataType"
        Public Const cftDecision As String = "Decision"
        Public Const cftDeploymentSpecification As String = "DeploymentSpecification" '5.3
        Public Const cftDevice As String = "Device"
        Public Const cftDiagramFrame As String = "DiagramFrame"
        Public Const cftEmbeddedElement As String = "EmbeddedElement"
        Public Const cftEntity As String = "Entity"
        Public Const cftEntryPoint As String = "EntryPoint"                        '5.0 (Update)
        Public Const cftEnumeration As String = "Enumeration"
        Public Const cftEvent As String = "Event"                                  '5.0 (Update)
        Public Const cftExceptionHandler As String = "ExceptionHandler"
        Public Const cftExecutionEnvironment As String = "ExecutionEnvironment"
        Public Const cftExitPoint As String = "ExitPoint"                          '5.0 (Update)
        Public Const cftExpansionNode As String = "ExpansionNode"                  '5.3
        Public Const cftExpansionRegion As String = "ExpansionRegion"              '5.3
        Public Const cftFeature As String = "Feature"
        Public Const cftGUIElement As String = "GUIElement"
        Public Const cftInformationItem As String = "InformationItem"
        Public Const cftInteraction As String = "Interaction"
        Public Const cftInteractionFragment As String = "InteractionFragment"
        Public Const cftInteractionOccurrence As String = "InteractionOccurrence"  '5.0 (update)
        Public Const cftInteractionState As String = "InteractionState"            '5.2 (update)
        Public Const cftInterface As String = "Interface"                          '5.0 (Update)
        Public Const cftInterruptibleActivityRegion As String = "InterruptibleActivityRegion" '5.0(Update)
        Public Const cftIssue As String = "Issue"
        Public Const cftLabel As String = "Label"
        Public Const cftLoopNode As String = "LoopNode"                            '5.3
        Public Const cftMergeNode As String = "MergeNode"
        Public Const cftMessageEndpoint As String = "MessageEndpoint"              '5.2 (update)
        Public Const cftNode As String = "Node"                                    '5.2 (update)
        Public Const cftNote As String = "Note"
        Public Const cftObject As String = "Object"
        Public Const cftObjectNode As String = "ObjectNode"
        Public Const cftParameter As String = "Parameter"                          '5.0 (Update)
        Public Const cftPart As String = "Part"                                    '5.0 (Update)
        Public Const cftPort As String = "Port"                                    '5.0 (Update)
        Public Const cftPrimitiveType As String = "PrimitiveType"
        Public Const cftProtocolStateMachine As String = "ProtocolStateMachine"
        ''' <summary>
        ''' ProvidedInterface and RequiredInterface are type names separate from Interface, so a
        ''' test against cftInterface alone matches neither of them.
        ''' </summary>
        Public Const cftProvidedInterface As String = "ProvidedInterface"
        Public Const cftRegion As String = "Region"
        Public Const cftReport As String = "Report"                                '5.2 (update)
        Public Const cftRequiredInterface As String = "RequiredInterface"
        Public Const cftRequirement As String = "Requirement"
        Public Const cftRisk As String = "Risk"
        Public Const cftScreen As String = "Screen"
        Public Const cftSequence As String = "Sequence"
        Public Const cftSignal As String = "Signal"
        Public Const cftState As String = "State"                                  '5.0 (Update)
        Public Const cftStateMachine As String = "StateMachine"
        Public Const cftStateNode As String = "StateNode"                          '5.0 (Update)
        Public Const cftSynchronization As String = "Synchronization"              '5.1 (Check)
        Public Const cftTask As String = "Task"
        Public Const cftText As String = "Text"
        Public Const cftTimeLine As String = "TimeLine"
        Public Const cftTrigger As String = "Trigger"
        Public Const cftUMLDiagram As String = "UMLDiagram"
        ''' <summary>
        ''' Every type name in this block is a single word with no spaces, so a value such as "Use
        ''' Case" would not equal cftUseCase.
        ''' </summary>
        Public Const cftUseCase As String = "UseCase"
        ' Visibility values
        Public Const cvPublic As String = "Public"
        ''' <summary>
        ''' These visibility words are grouped later in validVisibilityValues; cvPackage shares its
        ''' text with cftPackage, so a bare "Package" string is ambiguous until the context says
        ''' whether it is a type or a visibility.
        ''' </summary>
        Public Const cvPrivate As String = "Private"
        Public Const cvProtected As String = "Protected"
        Public Const cvPackage As String = "Package"
        ' Priority Values
        Public Const cpLow As String = "Low"
        ''' <summary>
        ''' Priorities are grouped in validPriorityValues in the order Low, Medium, High, and
        ''' anything built by walking that array keeps this order.
        ''' </summary>
        Public Const cpMedium As String = "Medium"
        Public Const cpHigh As String = "High"
        ' Elemennt tagged types 
        Public Const eAlias As String = "element.Alias"
        ''' <summary>
        ''' Keys in this block begin with the eight characters held in cElement, so a prefix test
        ''' against cElement picks them out; eID, eGUID, eObjectType and eMetaType have no dot after
        ''' "element" and would fail that test.
        ''' </summary>
        Public Const eAuthor As String = "element.Author"
        Public Const eComplexity As String = "element.Complexity"
        Public Const eCreated As String = "element.Created"
        Public Const eDifficulty As String = "element.Difficulty"                  '5.0
        Public Const eGenType As String = "element.GenType"                        '5.4
        Public Const eKeywords As String = "element.Keywords"                      '5.0
        Public Const eLocked As String = "element.Locked"                          '5.0
        Public Const eModified As String = "element.Modified"                      '5.0
        Public Const eName As String = "element.Name"
        Public Const eNotes As String = "element.Notes"
        Public Const ePhase As String = "element.Phase"                            '5.0
        ''' <summary>
        ''' The words stored under ePriority and eVisibility are the same ones listed in
        ''' validPriorityValues and validVisibilityValues, so those arrays are the lists to compare
        ''' such values against.
        ''' </summary>
        Public Const ePriority As String = "element.Priority"
        Public Const eStatus As String = "element.Status"
        Public Const eStereotype As String = "element.Stereotype"                  '5.0
        Public Const eType As String = "element.Type"
        Public Const eVersion As String = "element.Version"
        Public Const eVisibility As String = "element.Visibility"                  '5.0
        ''' <summary>
        ''' The key text is "element.Genfile" with a lowercase f, and eSort's text ends in
        ''' "SortOrder", so keys must be taken from these constants' values and not rebuilt from the
        ''' constant names.
        ''' </summary>
        Public Const eGenFile As String = "element.Genfile"                        '8.0.845
        Public Const eSort As String = "element.SortOrder"                         '5.0
        ''' <summary>
        ''' These four keys join "element" to the field name with no dot, unlike the rest of the
        ''' block, so stripping cElementLength characters from them would cut into the field name.
        ''' </summary>
        Public Const eID As String = "elementID"                                   '4.1
        Public Const eGUID As String = "elementGUID"                               '4.1
        Public Const eObjectType As String = "elementObjectType"                   '4.1
        Public Const eMetaType As String = "elementMetaType"                       '4.1
        Public Const eMultiplicity As String = "element.Multiplicity"             'This item is used to write to Connectors that are Elements

        'Package Specific data item
        Public Const pIsVersionControl As String = "package.IsVersionControlled"  '7.0.645

        'element based collections - read / write
        'Repository Collections
        Public Const colAttributes As String = "element.Attributes"
        ''' <summary>
        ''' Collection keys share the "element." prefix with the single-field keys above, so the
        ''' prefix alone does not separate a collection from a field; only the specific constant
        ''' does.
        ''' </summary>
        Public Const colAttributesEx As String = "element.AttributesEx"            'Not an object collection, get as a string delimited
        Public Const colBaseClasses As String = "element.BaseClasses"              'Not an object collection, get as a string delimited
        Public Const colConnectors As String = "element.Connectors"
        Public Const colConstraints As String = "element.Constraints"              '5.0
        Public Const colConstraintsEx As String = "element.ConstraintsEx"          '5.0
        Public Const colCustomProperties As String = "element.CustomProperties"
        Public Const colDiagrams As String = "element.Diagrams"
        Public Const colEfforts As String = "element.Efforts"
        Public Const colElements As String = "element.Elements"
        Public Const colEmbeddedElements As String = "element.EmbeddedElements"    '5.0
        Public Const colFiles As String = "element.Files"
        Public Const colIssues As String = "element.Issues"
        Public Const colMethods As String = "element.Methods"
        Public Const colMethodsEx As String = "element.MethodsEx"
        Public Const colMetrics As String = "element.Metrics"
        Public Const colPartitions As String = "element.Partitions"
        Public Const colRealizes As String = "element.Realizes"
        Public Const colRequirements As String = "element.Requirements"
        Public Const colRequirementsEx As String = "element.RequirementsEx"
        Public Const colResources As String = "element.Resources"
        Public Const colRisks As String = "element.Risks"
        Public Const colScenarios As String = "element.Scenarios"
        Public Const colStateTransitions As String = "element.StateTransitions"    '5.0 -  Not a collection but a object with Content and Weight
        Public Const colTaggedValues As String = "element.TaggedValues"
        Public Const colTaggedValuesEx As String = "element.TaggedValuesEx"        'Not an object collection, get as a string delimited
        Public Const colTests As String = "element.Tests"


        'Non EA element Type definitions
        Public Const cftNotSet As String = "NotSet"
        ''' <summary>
        ''' Attribute and Operation are not in the EA element type block, yet cftAttribute appears
        ''' in SupportedElementFormTypes and not in validElementTypes.
        ''' </summary>
        Public Const cftAttribute As String = "Attribute"
        ''' <summary>
        ''' 9 is the character count of "Attribute"; if the text of cftAttribute changes, this
        ''' number must change with it, or any length-based slicing will cut in the wrong place.
        ''' </summary>
        Public Const cftAttributeLength As Integer = 9
        Public Const cftOperation As String = "Operation"
        ''' <summary>
        ''' Also 9, here the length of "Operation"; the two lengths are equal only because both
        ''' words have nine letters, so each number must follow its own string.
        ''' </summary>
        Public Const cftOperationLength As Integer = 9

        ''' <summary>
        ''' When the tagged-value listing receives an MDG name equal to this label, or an empty one,
        ''' it returns every distinct property name in the object-properties table, leaving out
        ''' names that begin with "eaForms".
        ''' </summary>
        Public Const cNOMDG As String = "EA Core Elements"
        Public Const cElement As String = "element."
        ''' <summary>
        ''' 8 is the length of "element.", so dropping 8 leading characters from eName's
        ''' "element.Name" leaves "Name".
        ''' </summary>
        Public Const cElementLength As Integer = 8
        Public Const cValidationKey As String = "Valid key"
        Public Const cTV As String = "TV."
        ''' <summary>
        ''' 3 is the length of "TV.", so removing 3 leading characters from a key made of "TV."
        ''' followed by a tag name leaves just the tag name.
        ''' </summary>
        Public Const cTVLength As Integer = 3
        Public Const cSearch As String = "EA Search"

        ''' <summary>
        ''' Lists the types offered for forms. It differs from validElementTypes: it includes
        ''' cftAttribute, cftObjectNode and the literal "SysBoundary", which has no constant, and it
        ''' leaves out DataStore, Note and many other UML types. Like the other arrays here, it is
        ''' one shared Public Shared instance whose entries any caller can reassign, and such a
        ''' change is then seen by every user.
        ''' </summary>
        Public Shared SupportedElementFormTypes() As String = {cftAction,
                                                               cftActivity,
                                                               cftActor,
                                                               cftArtifact,
                                                               cftChange,
                                                               cftClass,
                                                               cftComponent,
                                                               cftEnumeration,
                                                               cftFeature,
                                                               cftInformationItem,
                                                               cftIssue,
                                                               cftObject,
                                                               cftPackage,
                                                               cftRequirement,
                                                               cftRisk,
                                                               cftTask,
                                                               cftUseCase,
                                                               cftGUIElement,
                                                               cftEvent,
                                                               cftArtifact,
                                                               cftAttribute,
                                                               cftDecision,
                                                               cftActivityPartition,
                                                               cftObjectNode,
                                                               cftNode,
                                                               "SysBoundary"
                                                               }

        '
        ' List of valid elementTypes that work with the VELVIVAN Engine
        '
        Public Shared validElementTypes() As String = {cftAction,
                                                       cftActivity,
                                                       cftActor,
                                                       cftArtifact,
                                                       cftChange,
                                                       cftClass,
                                                       cftComponent,
                                                       cftFeature,
                                                       cftInformationItem,
                                                       cftIssue,
                                                       cftObject,
                                                       cftPackage,
                                                       cftRequirement,
                                                       cftRisk,
                                                       cftTask,
                                                       cftUseCase,
                                                       cftEvent,
                                                       cftDataStore,
                                                       cftEnumeration,
                                                       cftExceptionHandler,
                                                       cftEntity,
                                                       cftGUIElement,
                                                       cftActivityPartition,
                                                       cftActivityRegion,
                                                       cftArtifact,
                                                       cftAssociation,
                                                       cftBoundary,
                                                       cftCollaboration,
                                                       cftConstraint,
                                                       cftDecision,
                                                       cftDeploymentSpecification,
                                                       cftEmbeddedElement,
                                                       cftEntryPoint,
                                                       cftExitPoint,
                                                       cftExpansionNode,
                                                       cftExpansionRegion,
                                                       cftDiagramFrame,
                                                       cftInteractionOccurrence,
                                                       cftInteractionState,
                                                       cftInterface,
                                                       cftInterruptibleActivityRegion,
                                                       cftNode,
                                                       cftNote,
                                                       cftParameter,
                                                       cftPart,
                                                       cftPort,
                                                       cftProvidedInterface,
                                                       cftReport,
                                                       cftRequiredInterface,
                                                       cftSequence,
                                                       cftState,
                                                       cftStateNode,
                                                       cftSynchronization,
                                                       cftText,
                                                       cftTimeLine,
                                                       cftUMLDiagram
                                                       }
        '
        ' List of valid Visibility values that work with the VELVIVAN Engine
        '
        Public Shared validVisibilityValues() As String = {cvPublic, cvPrivate, cvProtected, cvPackage}
        '
        ' List of valid Priority Values that work with the VELVIVAN Engine
        '
        Public Shared validPriorityValues() As String = {cpLow, cpMedium, cpHigh}

        '
        'Constraint Types
        Public Const cConstraint_PreCondition As String = "Pre-condition"
        ''' <summary>
        ''' The pre- and post-condition names contain a hyphen, so a match must use "Post-condition"
        ''' exactly and not a form such as "PostCondition".
        ''' </summary>
        Public Const cConstraint_PostCondition As String = "Post-condition"
        ''' <summary>
        ''' "Proposed" is a status word, not a constraint type, even though it sits in this group of
        ''' constraint constants.
        ''' </summary>
        Public Const cConstraint_DefaultStatus As String = "Proposed"

        ''' <summary>
        ''' Private and empty, so no code outside the class can create an instance; every member is
        ''' a Const or a Shared field, and none needs an instance.
        ''' </summary>
        Private Sub New()
            'Class cannot be created
        End Sub
    End Class
End Namespace
