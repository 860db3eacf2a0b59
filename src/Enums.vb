''' <summary>
''' Declares connection kinds with fixed values 0 and 1, and user actions implicitly numbered 0 to 4
''' in order.
''' </summary>
Public Enum ACTConnectionType
    NetWork = 0
    Internet = 1
End Enum

Public Enum UserAction
    DeleteRecords
    ExportToExcel
    RemoteAdmin
    HandheldSync
    AccountingLink
End Enum
