' Defines a single-value error enum and an interface for Boolean insert, update and delete plus
' DataTable-returning selects.
Imports System.Data.OleDb
Namespace QUAVAREL.VV.DB
Public Enum LLBLError
    AllOk = 0
End Enum


Public Interface ICommonDBAccess

    Function Insert() As Boolean
    Function Update() As Boolean
    Function Delete() As Boolean
    Function SelectOne() As DataTable
    Function SelectAll() As DataTable

End Interface
End Namespace
