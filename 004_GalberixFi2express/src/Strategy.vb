<Fi2Serializable("strategy")> _
Partial Public Class Strategy
    Inherits NamedAndDescribedStandardBase

End Class

Partial Public Class StrategyCollection
    Inherits Fi2ObjectCollection(Of Strategy)
End Class
