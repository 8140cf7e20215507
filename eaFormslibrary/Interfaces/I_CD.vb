Namespace Interfaces

    ''' <summary>
    ''' What a generated control tells its panel about its definition's data.
    ''' </summary>
    Public Interface I_CD
        ''' <summary>True when the control is mandatory and no value has been entered.</summary>
        Property MandatoryNotEntered As Boolean
    End Interface

End Namespace
