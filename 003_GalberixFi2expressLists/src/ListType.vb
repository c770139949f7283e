' Selects the fixed folder address that List.Load(listId, type) builds from.
Public Enum ListType
    Classlist
    Valuelist
End Enum
