''' <summary>
''' Marks an object that can be the source of a cost component (see ComponentSourceEnum).
''' </summary>
Public Interface ICostComponentSource
End Interface
