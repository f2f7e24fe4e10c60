''' <summary>
''' Selector contract that holds a context and selections, shows itself through ShowSelector, and
''' raises ContextNeeded and SelectionChanged.
''' </summary>
Public Interface ISelSelector
    Property SelectorContext As ISelContext
    Property Selections As ISelFullSelectedValues
    Property IsEditable As Boolean
    Property ValidateUserEntries As Boolean
    Function ShowSelector() As Boolean
    Event ContextNeeded(ByVal iSender As Object)
    Event SelectionChanged(ByVal iSender As Object)
End Interface
