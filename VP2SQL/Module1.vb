' Holds flags, strings and a record timestamp that other parts of the program read and set as
' module-wide shared state.
Imports System.Data.OleDb

Partial Module Module1
    Public I_type_acces As Boolean
    Public I_delim As Boolean
    Public I_decim As Boolean
    Public I_Repinit As String
    Public erreur As Boolean
    Public I_auto As Boolean
    Public texto, drv, MaxRec, RecDate, MaxTS As String
    Public RecTS As UInteger

    Private sconnstringString As String

End Module
