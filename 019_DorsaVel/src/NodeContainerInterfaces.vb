''' <summary>
''' A node container told before and after an operation on its items (adding, moving or removing by
''' drag and drop), e.g. to save its model once at the end.
''' </summary>
Public Interface INodeContainerOnItemOperations(Of T)
    Sub OnItemOperationStarted()
    Sub OnItemOperationCompleted()
End Interface

''' <summary>
''' A node container that decides which items may be chosen for it (in a node selection dialog).
''' </summary>
Public Interface INodeContainerChooseItemValidator(Of T)
    Function IsValidItem(initialObject As Object, item As T) As Boolean
End Interface
