' SQL Server stand-in: what the TDS layer (Tds*.vb) and the T-SQL engine (Engine*.vb) hand each other.

Public Enum SqlType
    Int
    BigInt
    SmallInt
    TinyInt
    Bit
    [Decimal]
    Float
    Real
    Money
    DateTime
    NVarChar
    VarChar
    NChar
    [Char]
    NText
    Text
    VarBinary
    UniqueIdentifier
End Enum

Public Class ResultColumn
    Public Name As String
    Public Type As SqlType
    ''' <summary>Characters for the (n)(var)char types, bytes for varbinary; -1 is max.</summary>
    Public MaxLength As Integer = -1
    Public Precision As Byte = 18
    Public Scale As Byte = 0
End Class

Public MustInherit Class BatchItem
End Class

''' <summary>One result set. A value is Nothing for NULL, else Integer, Long, Short, Byte, Boolean, Decimal,
''' Double, Single, DateTime, String, Byte() or Guid, as the column's type says.</summary>
Public Class ResultSetItem
    Inherits BatchItem
    Public Columns As New List(Of ResultColumn)
    Public Rows As New List(Of Object())
End Class

''' <summary>The end of a statement that counted rows (not sent under SET NOCOUNT ON); -1 for no count.</summary>
Public Class DoneItem
    Inherits BatchItem
    Public RowCount As Long = -1
End Class

''' <summary>An error (Severity above 10) or an informational message (PRINT, Severity 0).</summary>
Public Class MessageItem
    Inherits BatchItem
    Public Number As Integer
    Public Severity As Byte
    Public State As Byte = 1
    Public Text As String
    Public LineNumber As Integer = 1
End Class

''' <summary>The session's database changed (USE).</summary>
Public Class DatabaseChangedItem
    Inherits BatchItem
    Public OldName As String
    Public NewName As String
End Class

''' <summary>A parameter of an RPC call to sp_executesql.</summary>
Public Class SqlParameterValue
    Public Name As String
    Public Type As SqlType
    Public Value As Object
End Class

''' <summary>An error that ends a login or a statement, with SQL Server's error number.</summary>
Public Class StandInSqlException
    Inherits Exception
    Public Number As Integer
    Public Severity As Byte = 16
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class
