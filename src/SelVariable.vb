''' <summary>
''' Holds a variable's metadata in auto-properties that only code in the same assembly can set, and
''' exposes them through ISelVariable via private read-only properties with a 1 suffix, so interface
''' callers can read but not change them. The collection key is Uid, not TechName, and setting Uid
''' does not call OnKeyChanged. DisplayText simply returns LongText. ProcessingType and FLAGR have
''' no interface mapping here, so they are reachable only as Friend members. Clone from the base
''' copies all these values shallowly and drops event subscribers.
''' </summary>
Friend Class SelVariable
    Inherits SelCollectionEntryBase
    Implements ISelVariable

    Friend Property LongText() As String

    Friend Property ParameterSelection() As SELTParameterSelection

    Friend Property TechName() As String

    Friend Property Uid() As String

    Friend Property VariableType() As SELTVariableType

    Friend Property IsContextFree() As Boolean

    Friend Property IsDate() As Boolean

    Friend Property IsVersion() As Boolean

    Friend Property ProcessingType() As String

    Friend Property FLAGR() As String

    Protected Overrides ReadOnly Property _Key() As String
        Get
            Return Uid
        End Get
    End Property

    Private ReadOnly Property LongText1() As String Implements ISelVariable.LongText
        Get
            Return LongText
        End Get
    End Property

    Private ReadOnly Property ParameterSelection1() As SELTParameterSelection Implements ISelVariable.ParameterSelection
        Get
            Return ParameterSelection
        End Get
    End Property

    Private ReadOnly Property TechName1() As String Implements ISelVariable.TechName
        Get
            Return TechName
        End Get
    End Property

    Private ReadOnly Property Uid1() As String Implements ISelVariable.Uid
        Get
            Return Uid
        End Get
    End Property

    Private ReadOnly Property VariableType1() As SELTVariableType Implements ISelVariable.VariableType
        Get
            Return VariableType
        End Get
    End Property

    Public ReadOnly Property DisplayText() As String Implements ISelVariable.DisplayText
        Get
            Return LongText
        End Get
    End Property

    Private ReadOnly Property IsContextFree1() As Boolean Implements ISelVariable.IsContextFree
        Get
            Return IsContextFree
        End Get
    End Property

    Private ReadOnly Property IsDate1() As Boolean Implements ISelVariable.IsDate
        Get
            Return IsDate
        End Get
    End Property

    Private ReadOnly Property IsVersion1() As Boolean Implements ISelVariable.IsVersion
        Get
            Return IsVersion
        End Get
    End Property

End Class
