''' <summary>
''' Holds the highlight groups returned by the service. A Structure, because showHighlights
''' declares it without New and assigns items straight away.
''' </summary>
Public Structure highlight
    Public items() As zalvitor.ws.highlight
End Structure
