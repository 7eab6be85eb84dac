' SQL Server stand-in: the TDS tokens sent to the client (LOGINACK, ENVCHANGE, INFO, ERROR, COLMETADATA, ROW, DONE...)
' and the RPC parameters read from it. Strings go out under SQL_Latin1_General_CP1_CI_AS.

Class TdsWriter
    Inherits IO.BinaryWriter
    Public Const DoneMore = 1, DoneError = 2, DoneCount = &H10, DoneAttn = &H20
    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Friend Shared ReadOnly Ansi As Text.Encoding = Text.CodePagesEncodingProvider.Instance.GetEncoding(1252)
    Private mLastDone As Long = -1

    Sub New()
        MyBase.New(New IO.MemoryStream())
    End Sub

    Function ToArray() As Byte()
        Return CType(BaseStream, IO.MemoryStream).ToArray()
    End Function

    ''' <summary>The reply to a batch (DONE tokens) or to an RPC (DONEINPROC, RETURNSTATUS, DONEPROC).</summary>
    Shared Function Reply(items As List(Of BatchItem), isRpc As Boolean) As Byte()
        Dim w As New TdsWriter, token = If(isRpc, &HFF, &HFD)
        Dim i = 0
        While i < items.Count
            Dim it = items(i)
            If TypeOf it Is ResultSetItem Then
                Dim rs = DirectCast(it, ResultSetItem), counted = False
                w.ColMetadata(rs.Columns)
                For Each values In rs.Rows
                    w.Row(rs.Columns, values)
                Next
                If i + 1 < items.Count AndAlso TypeOf items(i + 1) Is DoneItem Then
                    i += 1
                    counted = DirectCast(items(i), DoneItem).RowCount >= 0
                End If
                ' The current-command field is fixed at 0xC1 for every result set, whereas SQL
                ' Server reports the command that actually produced the rows.
                w.Done(token, DoneMore Or If(counted, DoneCount, 0), &HC1, rs.Rows.Count)
            ElseIf TypeOf it Is DoneItem Then
                Dim n = DirectCast(it, DoneItem).RowCount
                w.Done(token, DoneMore Or If(n >= 0, DoneCount, 0), 0, Math.Max(n, 0))
            ElseIf TypeOf it Is MessageItem Then
                Dim m = DirectCast(it, MessageItem)
                w.Message(m.Severity > 10, m.Number, m.Severity, m.Text, m.LineNumber, m.State)
                If m.Severity > 10 Then w.Done(token, DoneMore Or DoneError, 0, 0)
            ElseIf TypeOf it Is DatabaseChangedItem Then
                Dim d = DirectCast(it, DatabaseChangedItem)
                w.EnvChange(1, d.NewName, d.OldName)
                w.Message(False, 5701, 0, "Changed database context to '" & d.NewName & "'.")
            End If
            i += 1
        End While
        If isRpc Then
            ' The RETURNSTATUS token always carries 0 here, whereas SQL Server sends the return
            ' value of the procedure that ran.
            w.Write(CByte(&H79)) : w.Write(0)
            w.Done(&HFE, 0, 0, 0)
        ElseIf w.mLastDone >= 0 AndAlso w.mLastDone + 13 = w.BaseStream.Length Then
            Dim b = w.ToArray()
            b(w.mLastDone + 1) = b(w.mLastDone + 1) And Not DoneMore
            Return b
        Else
            w.Done(&HFD, 0, 0, 0)
        End If
        Return w.ToArray()
    End Function

    Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        mLastDone = BaseStream.Position
        Write(token) : Write(CUShort(status)) : Write(CUShort(curCmd)) : Write(count)
    End Sub

    Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        WithLength(&HE3, Sub(b)
                             b.Write(type) : b.BVarChar(newValue) : b.BVarChar(oldValue)
                         End Sub)
    End Sub

    Sub EnvCollation()
        WithLength(&HE3, Sub(b)
                             b.Write(CByte(7)) : b.Write(CByte(5)) : b.Write(Collation) : b.Write(CByte(0))
                         End Sub)
    End Sub

    Sub Message(isError As Boolean, number As Integer, severity As Byte, msg As String, Optional line As Integer = 1, Optional state As Byte = 1)
        WithLength(If(isError, &HAA, &HAB), Sub(b)
                                                 b.Write(number) : b.Write(state) : b.Write(severity)
                                                 b.Write(CUShort(Math.Min(msg.Length, 4000)))
                                                 b.Write(Text.Encoding.Unicode.GetBytes(Left(msg, 4000)))
                                                 ' Every message names this machine as the server and
                                                 ' gives an empty procedure name, whereas SQL Server
                                                 ' fills in the procedure name when a message is
                                                 ' raised inside one.
                                                 b.BVarChar(Environment.MachineName) : b.BVarChar("") : b.Write(line)
                                             End Sub)
    End Sub

    ''' <summary>TDS 7.3B, server version 10.50.1600.</summary>
    Sub LoginAck()
        WithLength(&HAD, Sub(b)
                             b.Write(New Byte() {1, &H73, &HB, 0, 3}) : b.BVarChar("Microsoft SQL Server") : b.Write(New Byte() {10, 50, 6, 64})
                         End Sub)
    End Sub

    Private Sub WithLength(token As Byte, body As Action(Of TdsWriter))
        Dim b As New TdsWriter
        body(b)
        Write(token) : Write(CUShort(b.BaseStream.Length)) : Write(b.ToArray())
    End Sub

    Private Sub BVarChar(s As String)
        Write(CByte(s.Length)) : Write(Text.Encoding.Unicode.GetBytes(s))
    End Sub

    Private Shared Function IsUnicode(c As ResultColumn) As Boolean
        Return c.Type = SqlType.NVarChar OrElse c.Type = SqlType.NChar OrElse c.Type = SqlType.NText
    End Function

    Private Shared Function IsMax(c As ResultColumn) As Boolean
        Return c.MaxLength < 0 OrElse c.MaxLength * If(IsUnicode(c), 2, 1) > 8000
    End Function

    Sub ColMetadata(columns As List(Of ResultColumn))
        Write(CByte(&H81)) : Write(CUShort(columns.Count))
        For Each c In columns
            ' Every column is flagged nullable here, whereas SQL Server sets the nullable flag
            ' from each column's definition, so NOT NULL columns come back without it.
            Write(0) : Write(CUShort(9)) ' user type; flags: nullable, updatability unknown
            Select Case c.Type
                Case SqlType.Int : Write(New Byte() {&H26, 4})
                Case SqlType.BigInt : Write(New Byte() {&H26, 8})
                Case SqlType.SmallInt : Write(New Byte() {&H26, 2})
                Case SqlType.TinyInt : Write(New Byte() {&H26, 1})
                Case SqlType.Bit : Write(New Byte() {&H68, 1})
                Case SqlType.Decimal : Write(New Byte() {&H6A, 17, c.Precision, c.Scale})
                Case SqlType.Float : Write(New Byte() {&H6D, 8})
                Case SqlType.Real : Write(New Byte() {&H6D, 4})
                Case SqlType.Money : Write(New Byte() {&H6E, 8})
                Case SqlType.DateTime : Write(New Byte() {&H6F, 8})
                Case SqlType.UniqueIdentifier : Write(New Byte() {&H24, 16})
                Case SqlType.NText, SqlType.Text
                    Write(CByte(If(c.Type = SqlType.NText, &H63, &H23))) : Write(&H7FFFFFFF) : Write(Collation) : Write(CByte(0))
                Case SqlType.VarBinary
                    Write(CByte(&HA5)) : Write(CUShort(If(IsMax(c), &HFFFF, c.MaxLength)))
                Case Else ' (n)(var)char
                    Dim code = If(IsUnicode(c), &HE7, &HA7)
                    If Not IsMax(c) AndAlso (c.Type = SqlType.NChar OrElse c.Type = SqlType.Char) Then code += 8
                    Write(CByte(code)) : Write(CUShort(If(IsMax(c), &HFFFF, c.MaxLength * If(IsUnicode(c), 2, 1)))) : Write(Collation)
            End Select
            BVarChar(c.Name)
        Next
    End Sub

    Sub Row(columns As List(Of ResultColumn), values As Object())
        Write(CByte(&HD1))
        For i = 0 To columns.Count - 1
            Dim c = columns(i), v = values(i)
            If TypeOf v Is DBNull Then v = Nothing
            Select Case c.Type
                Case SqlType.NVarChar, SqlType.NChar, SqlType.VarChar, SqlType.Char, SqlType.NText, SqlType.Text, SqlType.VarBinary
                    Dim bytes As Byte() = Nothing
                    If TypeOf v Is Byte() Then
                        bytes = v
                    ElseIf v IsNot Nothing Then
                        bytes = If(IsUnicode(c), Text.Encoding.Unicode, Ansi).GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                    End If
                    If c.Type = SqlType.NText OrElse c.Type = SqlType.Text Then ' text pointer, timestamp, length
                        If bytes Is Nothing Then Write(CByte(0)) Else Write(CByte(16)) : Write(New Byte(23) {}) : Write(bytes.Length) : Write(bytes)
                    ElseIf Not IsMax(c) Then
                        If bytes Is Nothing Then Write(UShort.MaxValue) Else Write(CUShort(bytes.Length)) : Write(bytes)
                    ElseIf bytes Is Nothing Then ' PLP: total length, one chunk, terminator
                        Write(ULong.MaxValue)
                    Else
                        Write(CULng(bytes.Length))
                        If bytes.Length > 0 Then Write(bytes.Length) : Write(bytes)
                        Write(0)
                    End If
                Case Else
                    Dim bytes = If(v Is Nothing, New Byte() {}, FixedBytes(c, v))
                    Write(CByte(bytes.Length)) : Write(bytes)
            End Select
        Next
    End Sub

    Private Shared Function FixedBytes(c As ResultColumn, v As Object) As Byte()
        Select Case c.Type
            Case SqlType.Int : Return BitConverter.GetBytes(CInt(v))
            Case SqlType.BigInt : Return BitConverter.GetBytes(CLng(v))
            Case SqlType.SmallInt : Return BitConverter.GetBytes(CShort(v))
            Case SqlType.TinyInt : Return {CByte(v)}
            Case SqlType.Bit : Return {CByte(If(CBool(v), 1, 0))}
            Case SqlType.Float : Return BitConverter.GetBytes(CDbl(v))
            Case SqlType.Real : Return BitConverter.GetBytes(CSng(v))
            Case SqlType.Money ' 1/10000 units, high half first
                Dim m = CLng(Decimal.Round(CDec(v) * 10000))
                Return BitConverter.GetBytes(CInt(m >> 32)).Concat(BitConverter.GetBytes(CUInt(m And &HFFFFFFFFL))).ToArray()
            Case SqlType.DateTime ' days since 1900-01-01, 1/300 s since midnight
                Dim d = CDate(v)
                Dim days = (d.Date - #1/1/1900#).Days, ticks = CLng(Math.Round(d.TimeOfDay.Ticks * 3 / 100000.0))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                Return BitConverter.GetBytes(days).Concat(BitConverter.GetBytes(CUInt(ticks))).ToArray()
            Case SqlType.UniqueIdentifier : Return If(TypeOf v Is Guid, CType(v, Guid), Guid.Parse(v)).ToByteArray()
            Case Else ' decimal: sign, then 16 bytes of the value scaled to an integer
                Dim sd = Data.SqlTypes.SqlDecimal.ConvertToPrecScale(New Data.SqlTypes.SqlDecimal(CDec(v)), c.Precision, c.Scale)
                Return {CByte(If(sd.IsPositive, 1, 0))}.Concat(sd.Data.SelectMany(Function(x) BitConverter.GetBytes(x))).ToArray()
        End Select
    End Function

    ''' <summary>One RPC parameter: name, status, TYPE_INFO, value.</summary>
    Shared Function ReadParameter(r As IO.BinaryReader) As SqlParameterValue
        Dim p As New SqlParameterValue With {.Name = Text.Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))}
        r.ReadByte() ' status
        Dim type = r.ReadByte(), n As Integer
        Select Case type
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 ' intn, bitn, floatn, moneyn, datetimen, uniqueidentifier
                Dim size = r.ReadByte()
                n = r.ReadByte()
                Select Case type
                    Case &H26
                        p.Type = If(size = 1, SqlType.TinyInt, If(size = 2, SqlType.SmallInt, If(size = 4, SqlType.Int, SqlType.BigInt)))
                        If n > 0 Then p.Value = If(n = 1, r.ReadByte(), If(n = 2, r.ReadInt16(), If(n = 4, CObj(r.ReadInt32()), r.ReadInt64())))
                    Case &H68
                        p.Type = SqlType.Bit
                        If n > 0 Then p.Value = r.ReadByte() <> 0
                    Case &H6D
                        p.Type = If(size = 4, SqlType.Real, SqlType.Float)
                        If n > 0 Then p.Value = If(n = 4, CObj(r.ReadSingle()), r.ReadDouble())
                    Case &H6E
                        p.Type = SqlType.Money
                        If n > 0 Then p.Value = If(n = 4, r.ReadInt32(), (CLng(r.ReadInt32()) << 32) Or r.ReadUInt32()) / 10000D
                    Case &H6F
                        p.Type = SqlType.DateTime
                        If n = 4 Then p.Value = #1/1/1900#.AddDays(r.ReadUInt16()).AddMinutes(r.ReadUInt16())
                        If n = 8 Then p.Value = #1/1/1900#.AddDays(r.ReadInt32()).AddMilliseconds(Math.Round(r.ReadUInt32() / 0.3))
                    Case Else
                        p.Type = SqlType.UniqueIdentifier
                        If n > 0 Then p.Value = New Guid(r.ReadBytes(16))
                End Select
            Case &H6A, &H6C ' decimaln, numericn
                r.ReadByte()
                Dim precision = r.ReadByte(), scale = r.ReadByte()
                n = r.ReadByte() : p.Type = SqlType.Decimal
                If n = 0 Then Return p
                Dim positive = r.ReadByte() = 1, data = r.ReadBytes(n - 1).Concat(New Byte(15) {}).ToArray()
                p.Value = New Data.SqlTypes.SqlDecimal(precision, scale, positive, BitConverter.ToInt32(data, 0), BitConverter.ToInt32(data, 4),
                                         BitConverter.ToInt32(data, 8), BitConverter.ToInt32(data, 12)).Value
            Case &H28, &H2A ' date, datetime2
                Dim scale = If(type = &H2A, r.ReadByte(), 0)
                n = r.ReadByte() : p.Type = SqlType.DateTime
                If n = 0 Then Return p
                Dim time = r.ReadBytes(n - 3).Concat(New Byte(7) {}).ToArray(), days = r.ReadBytes(3).Concat(New Byte() {0}).ToArray()
                p.Value = New Date(BitConverter.ToInt32(days, 0) * TimeSpan.TicksPerDay + BitConverter.ToInt64(time, 0) * CLng(10 ^ (7 - scale)))
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD ' nvarchar, varchar, nchar, char, varbinary, binary
                Dim max = r.ReadUInt16()
                If type <> &HA5 AndAlso type <> &HAD Then r.ReadBytes(5) ' collation
                Dim bytes As Byte() = Nothing
                If max <> &HFFFF Then
                    n = r.ReadUInt16()
                    If n <> &HFFFF Then bytes = r.ReadBytes(n)
                ElseIf r.ReadUInt64() <> ULong.MaxValue Then ' PLP chunks
                    Dim all As New IO.MemoryStream
                    Do
                        n = r.ReadInt32()
                        all.Write(r.ReadBytes(n), 0, n)
                    Loop While n > 0
                    bytes = all.ToArray()
                End If
                p.Type = If(type = &HA5 OrElse type = &HAD, SqlType.VarBinary, If(type = &HE7 OrElse type = &HEF, SqlType.NVarChar, SqlType.VarChar))
                p.Value = If(bytes Is Nothing OrElse p.Type = SqlType.VarBinary, bytes, If(p.Type = SqlType.NVarChar, Text.Encoding.Unicode, Ansi).GetString(bytes))
            Case &H63, &H23 ' ntext, text
                r.ReadInt32() : r.ReadBytes(5)
                n = r.ReadInt32() : p.Type = If(type = &H63, SqlType.NText, SqlType.Text)
                If n >= 0 Then p.Value = If(type = &H63, Text.Encoding.Unicode, Ansi).GetString(r.ReadBytes(n))
            Case Else
                ' Parameter types outside the cases above, such as time, datetimeoffset, xml or
                ' sql_variant, fail here with error 8009, whereas SQL Server accepts them.
                Throw New StandInSqlException(8009, "The parameter type 0x" & Hex(type) & " of " & p.Name & " is not served by the stand-in.")
        End Select
        Return p
    End Function
End Class
