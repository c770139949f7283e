''' <summary>
''' Values follow declaration order, so fi2document_link is 0 and the default.
''' </summary>
Public Enum DocumentChoiceType

    fi2document_link

    fi2document_document

    [enum]
End Enum
