''' <summary>
''' Bundles what a selector works with: the object being selected, the current selections, the
''' metadata source for values, and display, mode and permission settings.
''' </summary>
Public Interface ISelContext
    Property SelectionObject As ISelInfoObject
    Property Selections As ISelFullSelectedValues
    Property ValueSource As ISelGetMetaData
    Property DisplayFormat As SELTPresentation
    Property SelectorType As SELTSelectorType
    Property ExecutionMode As SELTExecutionMode
    Property AllowExpandCollapse As Boolean
    Property AllowExternalInput As Boolean
    Property AllowContainsPattern As Boolean
End Interface
