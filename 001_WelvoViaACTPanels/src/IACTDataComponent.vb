''' <summary>
''' A data component over ACT! records: which kind of record it lists and its record-manager
''' field.
''' </summary>
Public Interface IACTDataComponent
    Inherits IDataComponent

    ReadOnly Property ComponentType() As Globals.ComponentTypes
    ReadOnly Property fdRecordManager() As IField
End Interface
