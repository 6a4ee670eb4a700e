' Stands in for Microsoft SQL Server: TDS token writing (results, DONE, ERROR, ENVCHANGE, LOGINACK) and
' reading of typed RPC parameter values.
Imports System.Globalization
Imports System.Numerics

''' <summary>One result column as sent in COLMETADATA.</summary>
Public Class ResultColumn
    Public Name As String
    Public Type As Byte          ' &H26 INTN, &H68 BITN, &H6D FLTN, &H6A DECIMALN, &H6F DATETIMN, &HE7 NVARCHAR, &HA5 BIGVARBINARY
    Public Size As Integer       ' INTN bytes, or character/byte length
    Public Precision As Byte
    Public Scale As Byte
    Public Plp As Boolean
End Class

''' <summary>Builds the token stream of one reply.</summary>
Public Class TokenWriter
    Public Const DoneToken As Byte = &HFD, DoneProcToken As Byte = &HFE, DoneInProcToken As Byte = &HFF
    Public Const DoneMore As Integer = 1, DoneError As Integer = 2, DoneCount As Integer = &H10, DoneAttn As Integer = &H20
    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private ReadOnly ms As New MemoryStream()
    Private lastDone As Long = -1

    Public Function ToArray() As Byte()
        Return ms.ToArray()
    End Function

    Private Sub B(v As Integer)
        ms.WriteByte(CByte(v And &HFF))
    End Sub
    Private Sub U16(v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Private Sub I32(v As Integer)
        Dim bytes = BitConverter.GetBytes(v) : ms.Write(bytes, 0, 4)
    End Sub
    Private Sub I64(v As Long)
        Dim bytes = BitConverter.GetBytes(v) : ms.Write(bytes, 0, 8)
    End Sub
    Private Sub Raw(bytes As Byte())
        ms.Write(bytes, 0, bytes.Length)
    End Sub
    Private Sub BVarChar(s As String)
        B(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub
    Private Sub UsVarChar(s As String)
        U16(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>Writes a token whose 2-byte length is patched after its body.</summary>
    Private Sub WithLength(token As Byte, body As Action)
        B(token)
        Dim at = ms.Position
        U16(0)
        body()
        Dim [end] = ms.Position
        ms.Position = at
        U16(CInt([end] - at - 2))
        ms.Position = [end]
    End Sub

    ''' <summary>DONE, DONEPROC or DONEINPROC; the MORE bit is cleared on the last one by FinishDone.</summary>
    Public Sub Done(status As Integer, curCmd As Integer, count As Long, Optional token As Byte = DoneToken)
        B(token)
        lastDone = ms.Position
        U16(status Or DoneMore) : U16(curCmd) : I64(count)
    End Sub

    ''' <summary>Marks the last DONE as final, or adds a final DONE when none was sent or tokens follow the last.</summary>
    Public Sub FinishDone()
        If lastDone < 0 OrElse ms.Position > lastDone + 12 Then Done(0, 0, 0)
        Dim [end] = ms.Position
        ms.Position = lastDone
        Dim status = ms.ReadByte()
        ms.Position = lastDone
        B(status And Not DoneMore)
        ms.Position = [end]
    End Sub

    Public Sub ErrorToken(number As Integer, message As String, Optional severity As Integer = 16, Optional token As Byte = &HAA)
        WithLength(token, Sub()
                              ' State and line number are always written as 1 and the server name
                              ' is fixed, whereas SQL Server sends each error's own state, its
                              ' line within the batch and the instance's own name.
                              I32(number) : B(1) : B(severity)
                              UsVarChar(message) : BVarChar("SQLSTANDIN") : BVarChar("") : I32(1)
                          End Sub)
    End Sub

    Public Sub Info(number As Integer, message As String)
        ErrorToken(number, message, 0, &HAB)
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        WithLength(&HE3, Sub()
                             B(type) : BVarChar(newValue) : BVarChar(oldValue)
                         End Sub)
    End Sub

    Public Sub EnvChangeBytes(type As Integer, newValue As Byte(), oldValue As Byte())
        WithLength(&HE3, Sub()
                             B(type) : B(newValue.Length) : Raw(newValue) : B(oldValue.Length) : Raw(oldValue)
                         End Sub)
    End Sub

    Public Sub LoginAck()
        WithLength(&HAD, Sub()
                             B(1) : Raw(New Byte() {&H74, 0, 0, 4})
                             BVarChar("Microsoft SQL Server") : Raw(Session.VersionBytes())
                         End Sub)
    End Sub

    Public Sub ReturnStatus(value As Integer)
        B(&H79) : I32(value)
    End Sub

    ''' <summary>COLMETADATA followed by one ROW per row.</summary>
    Public Sub ResultSet(columns As List(Of ResultColumn), rows As List(Of Object()))
        B(&H81) : U16(columns.Count)
        For Each c In columns
            ' Every column is flagged nullable with user type 0, whereas SQL Server sets
            ' nullability column by column.
            I32(0) : U16(&H9) : B(c.Type) ' nullable, updatability unknown (not read-only)
            Select Case c.Type
                Case &H26, &H68, &H6D, &H6F : B(c.Size)
                Case &H6A : B(17) : B(c.Precision) : B(c.Scale)
                ' Every NVARCHAR column gets the same fixed collation, whereas SQL Server sends
                ' the collation of each column.
                Case &HE7 : U16(If(c.Plp, &HFFFF, c.Size * 2)) : Raw(Collation)
                Case &HA5 : U16(If(c.Plp, &HFFFF, c.Size))
            End Select
            BVarChar(c.Name)
        Next
        For Each row In rows
            B(&HD1)
            For k = 0 To columns.Count - 1
                WriteValue(columns(k), row(k))
            Next
        Next
    End Sub

    Private Sub WriteValue(c As ResultColumn, v As Object)
        Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
        Select Case c.Type
            Case &H26
                If isNull Then B(0) : Return
                Dim n = Convert.ToInt64(v, CultureInfo.InvariantCulture)
                B(c.Size)
                Select Case c.Size
                    Case 1 : B(CInt(n And &HFF))
                    Case 2 : U16(CInt(n And &HFFFF))
                    Case 4 : I32(CInt(n))
                    Case Else : I64(n)
                End Select
            Case &H68
                If isNull Then B(0) : Return
                B(1) : B(If(Convert.ToBoolean(v), 1, 0))
            Case &H6D
                If isNull Then B(0) : Return
                B(8) : Raw(BitConverter.GetBytes(Convert.ToDouble(v, CultureInfo.InvariantCulture)))
            Case &H6F
                If isNull Then B(0) : Return
                Dim d = SqlValues.ToDate(v)
                Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                Dim days = CInt((d.Date - New Date(1900, 1, 1)).TotalDays)
                If ticks >= 25920000 Then ticks -= 25920000 : days += 1
                B(8) : I32(days) : I32(CInt(ticks))
            Case &H6A
                If isNull Then B(0) : Return
                Dim dec = Math.Round(Convert.ToDecimal(v, CultureInfo.InvariantCulture), c.Scale, MidpointRounding.AwayFromZero)
                Dim unscaled = BigInteger.Abs(New BigInteger(dec * CDec(Math.Pow(10, c.Scale))))
                Dim len = If(c.Precision <= 9, 4, If(c.Precision <= 19, 8, If(c.Precision <= 28, 12, 16)))
                Dim mag = unscaled.ToByteArray()
                B(len + 1) : B(If(dec < 0, 0, 1))
                For k = 0 To len - 1
                    B(If(k < mag.Length, mag(k), 0))
                Next
            Case &HE7
                If c.Plp Then
                    If isNull Then I64(-1) : Return
                    Dim bytes = Encoding.Unicode.GetBytes(SqlValues.ToText(v))
                    I64(bytes.Length)
                    If bytes.Length > 0 Then I32(bytes.Length) : Raw(bytes)
                    I32(0)
                Else
                    If isNull Then U16(&HFFFF) : Return
                    Dim bytes = Encoding.Unicode.GetBytes(SqlValues.ToText(v))
                    U16(bytes.Length) : Raw(bytes)
                End If
            Case &HA5
                Dim bytes = If(isNull, Nothing, SqlValues.ToBytes(v))
                If c.Plp Then
                    If isNull Then I64(-1) : Return
                    I64(bytes.Length)
                    If bytes.Length > 0 Then I32(bytes.Length) : Raw(bytes)
                    I32(0)
                Else
                    If isNull Then U16(&HFFFF) : Return
                    U16(bytes.Length) : Raw(bytes)
                End If
        End Select
    End Sub

End Class

''' <summary>Reads the body of a client message: RPC names, flags and typed parameter values.</summary>
Public Class TdsReader
    Private ReadOnly buf As Byte()
    Private pos As Integer

    Public Sub New(buf As Byte(), start As Integer)
        Me.buf = buf
        pos = start
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return pos >= buf.Length
        End Get
    End Property
    Public Function Peek() As Integer
        Return buf(pos)
    End Function
    Public Function Byte1() As Integer
        pos += 1 : Return buf(pos - 1)
    End Function
    Public Function ReadU16() As Integer
        pos += 2 : Return BitConverter.ToUInt16(buf, pos - 2)
    End Function
    Public Function Int() As Integer
        pos += 4 : Return BitConverter.ToInt32(buf, pos - 4)
    End Function
    Public Function Bytes(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Buffer.BlockCopy(buf, pos, r, 0, n)
        pos += n
        Return r
    End Function
    Public Function UnicodeString(chars As Integer) As String
        pos += chars * 2 : Return Encoding.Unicode.GetString(buf, pos - chars * 2, chars * 2)
    End Function

    Private Function Plp() As Byte()
        Dim total = BitConverter.ToUInt64(buf, pos) : pos += 8
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = Int()
            If n = 0 Then Exit Do
            ms.Write(buf, pos, n) : pos += n
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function Text(bytes As Byte(), unicode As Boolean) As Object
        If bytes Is Nothing Then Return DBNull.Value
        ' Non-Unicode text is always decoded with one fixed code page, and TypedValue skips the
        ' collation bytes without using them, whereas SQL Server takes the code page from that
        ' collation.
        Return If(unicode, Encoding.Unicode.GetString(bytes), Encoding.GetEncoding(28591).GetString(bytes))
    End Function

    ''' <summary>TYPE_INFO then the value, as a SQLite-ready value (dates as 'yyyy-MM-dd HH:mm:ss.fff').</summary>
    Public Function TypedValue() As Object
        Dim type = Byte1()
        Select Case type
            Case &H1F : Return DBNull.Value
            Case &H30 : Return CLng(Byte1())
            Case &H32 : Return CLng(Byte1())
            Case &H34 : Return FixedInt(2)
            Case &H38 : Return CLng(Int())
            Case &H7F : Return FixedInt(8)
            Case &H3B : Return CDbl(BitConverter.ToSingle(Bytes(4), 0))
            Case &H3E : Return BitConverter.ToDouble(Bytes(8), 0)
            Case &H3C, &H7A : Return Money(If(type = &H3C, 8, 4))
            Case &H3D, &H3A : Return DateTimeValue(If(type = &H3D, 8, 4))
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                Byte1()
                Dim len = Byte1()
                If len = 0 Then Return DBNull.Value
                Select Case type
                    Case &H26 : Return FixedInt(len)
                    Case &H68 : Return CLng(Byte1())
                    Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(Bytes(4), 0)), BitConverter.ToDouble(Bytes(8), 0))
                    Case &H6E : Return Money(len)
                    Case &H6F : Return DateTimeValue(len)
                    Case Else : Return New Guid(Bytes(16)).ToString().ToUpperInvariant()
                End Select
            Case &H6A, &H6C, &H37, &H3F
                Byte1()
                Byte1()
                Dim scale = Byte1()
                Dim len = Byte1()
                If len = 0 Then Return DBNull.Value
                Dim sign = Byte1()
                Dim mag = Bytes(len - 1)
                Dim unsigned(mag.Length) As Byte
                Buffer.BlockCopy(mag, 0, unsigned, 0, mag.Length)
                Dim n = New BigInteger(unsigned)
                If sign = 0 Then n = -n
                If scale = 0 AndAlso BigInteger.Abs(n) < Long.MaxValue Then Return CLng(n)
                ' Decimals that have a scale, or that are too large for a Long, come back as
                ' Double, so digits beyond its precision are lost, whereas SQL Server keeps the
                ' exact decimal value.
                Return CDbl(n) / Math.Pow(10, scale)
            Case &H28
                Dim len = Byte1()
                If len = 0 Then Return DBNull.Value
                Return SqlValues.Format(DateFromDays(Bytes(3)))
            Case &H29, &H2A, &H2B
                Dim scale = Byte1()
                Dim len = Byte1()
                If len = 0 Then Return DBNull.Value
                Dim timeLen = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                Dim tb(7) As Byte
                Buffer.BlockCopy(Bytes(timeLen), 0, tb, 0, timeLen)
                Dim time = TimeSpan.FromTicks(CLng(BitConverter.ToInt64(tb, 0) * Math.Pow(10, 7 - scale)))
                ' TIME is cut to milliseconds, whereas SQL Server keeps up to seven fractional
                ' digits.
                If type = &H29 Then Return time.ToString("hh\:mm\:ss\.fff")
                Dim d = DateFromDays(Bytes(3)) + time
                If type = &H2B Then d = d.AddMinutes(FixedInt(2))
                Return SqlValues.Format(d)
            Case &HA5, &HA7, &HAD, &HAF, &HE7, &HEF
                Dim maxLen = ReadU16()
                If type = &HA7 OrElse type = &HAF OrElse type = &HE7 OrElse type = &HEF Then Bytes(5)
                Dim data As Byte()
                If maxLen = &HFFFF Then
                    data = Plp()
                Else
                    Dim len = ReadU16()
                    data = If(len = &HFFFF, Nothing, Bytes(len))
                End If
                If type = &HA5 OrElse type = &HAD Then Return If(data Is Nothing, CObj(DBNull.Value), data)
                Return Text(data, type = &HE7 OrElse type = &HEF)
            Case &H22, &H23, &H63
                Int()
                If type <> &H22 Then Bytes(5)
                Dim len = Int()
                Dim data = If(len = -1, Nothing, Bytes(len))
                If type = &H22 Then Return If(data Is Nothing, CObj(DBNull.Value), data)
                Return Text(data, type = &H63)
            Case Else
                ' Types not listed, such as sql_variant, xml and table-valued parameters, are
                ' rejected here with 8016, though SQL Server accepts them as RPC parameters.
                Throw New SqlError(8016, $"The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Parameter type 0x{type:X2} is not supported.")
        End Select
    End Function

    Private Function FixedInt(len As Integer) As Long
        Select Case len
            Case 1 : Return Byte1()
            Case 2 : pos += 2 : Return BitConverter.ToInt16(buf, pos - 2)
            Case 4 : Return Int()
            Case Else : pos += 8 : Return BitConverter.ToInt64(buf, pos - 8)
        End Select
    End Function

    Private Function Money(len As Integer) As Double
        ' Money is returned as Double, which cannot hold every value that SQL Server keeps exactly
        ' to four decimal places.
        If len = 4 Then Return Int() / 10000.0
        Dim high = CLng(Int())
        Dim low = Int() And &HFFFFFFFFL
        Return ((high << 32) Or low) / 10000.0
    End Function

    Private Function DateTimeValue(len As Integer) As String
        If len = 4 Then
            Dim days = ReadU16(), minutes = ReadU16()
            Return SqlValues.Format(New Date(1900, 1, 1).AddDays(days).AddMinutes(minutes))
        End If
        Dim d = Int()
        Dim ticks = Int() And &HFFFFFFFFL
        Return SqlValues.Format(New Date(1900, 1, 1).AddDays(d).AddMilliseconds(Math.Round(ticks / 0.3)))
    End Function

    Private Shared Function DateFromDays(b As Byte()) As Date
        Return New Date(1, 1, 1).AddDays(CInt(b(0)) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16))
    End Function
End Class
