''' <summary>
''' fi2value_value is 0, so a new ComplexValue starts on the single-value choice.
''' </summary>
Public Enum ComplexValueChoiceType
    fi2value_value
    fi2value_fieldvalues
End Enum
