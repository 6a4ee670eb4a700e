' Stands in for Microsoft SQL Server: value conversions (dates stored as 'yyyy-MM-dd HH:mm:ss.fff') and the
' T-SQL built-in functions that SQLite lacks, registered as SQLite functions.
Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Converts values between .NET types and SQL Server's text forms, keeping dates as text in the
''' stored 'yyyy-MM-dd HH:mm:ss.fff' pattern, and exposes T-SQL built-ins as SQLite scalar functions
''' named T_*. RegisterAll has to run before a connection is opened. Each function's Invoke returns
''' NULL for any NULL argument unless NullIn is off. A SqlError raised inside a function is rethrown
''' as a plain exception, and the original is kept in FunctionError for the calling thread.
''' </summary>
Public Module SqlValues
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly UsCulture As New CultureInfo("en-US")
    Private ReadOnly StoredDate As New Regex("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$")
    Private ReadOnly Formats As String() = {"yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-ddTHH:mm:ss", "yyyyMMdd", "yyyy-MM-dd HH:mm:ss.fffffff", "yyyy-MM-dd HH:mm:ss.FFFFFFF"}

    Public Function IsNull(v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    Public Function Format(d As Date) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
    End Function

    ''' <summary>True for text exactly in the stored date form.</summary>
    Public Function IsStoredDate(v As Object) As Boolean
        Return TypeOf v Is String AndAlso StoredDate.IsMatch(CStr(v))
    End Function

    Public Function TryDate(v As Object, ByRef d As Date) As Boolean
        If TypeOf v Is Date Then d = CDate(v) : Return True
        If TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Double Then
            d = New Date(1900, 1, 1).AddDays(Convert.ToDouble(v)) : Return True
        End If
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim()
            If Date.TryParseExact(s, Formats, Inv, DateTimeStyles.None, d) Then Return True
            Return Date.TryParse(s, UsCulture, DateTimeStyles.None, d)
        End If
        Return False
    End Function

    Public Function ToDate(v As Object) As Date
        Dim d As Date
        If TryDate(v, d) Then Return d
        Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
    End Function

    Public Function ToText(v As Object) As String
        If TypeOf v Is String Then Return CStr(v)
        If TypeOf v Is Date Then Return Format(CDate(v))
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
        If TypeOf v Is Byte() Then Return "0x" & BitConverter.ToString(CType(v, Byte())).Replace("-", "")
        Return Convert.ToString(v, Inv)
    End Function

    Public Function ToBytes(v As Object) As Byte()
        If TypeOf v Is Byte() Then Return CType(v, Byte())
        Return Encoding.GetEncoding(28591).GetBytes(ToText(v))
    End Function

    ''' <summary>Length, precision or scale arguments of a type such as decimal(12,2).</summary>
    Public Function TypeArgs(typeName As String) As Integer()
        Dim m = Regex.Match(typeName, "\(([^)]*)\)")
        If Not m.Success Then Return New Integer() {}
        Return m.Groups(1).Value.Split(","c).Select(Function(x) CInt(Val(x))).ToArray()
    End Function

    ''' <summary>CONVERT/CAST to a T-SQL type; style as CONVERT's third argument.</summary>
    Public Function ConvertTo(typeName As String, v As Object, style As Integer, tryOnly As Boolean) As Object
        If IsNull(v) Then Return DBNull.Value
        Dim b = Translator.BaseType(typeName)
        Dim a = TypeArgs(typeName)
        Try
            Select Case b
                ' No range check is made for the target type: converting 300 to tinyint returns
                ' 300 here, while SQL Server raises an arithmetic overflow error.
                Case "int", "bigint", "smallint", "tinyint", "integer"
                    If IsStoredDate(v) Then
                        Dim d = ToDate(v)
                        Return CLng((d.Date - New Date(1900, 1, 1)).TotalDays) + If(d.Hour >= 12, 1, 0)
                    End If
                    If TypeOf v Is String Then
                        Dim n As Long
                        If Long.TryParse(CStr(v).Trim(), NumberStyles.AllowLeadingSign Or NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite, Inv, n) Then Return n
                        Throw New SqlError(245, $"Conversion failed when converting the varchar value '{v}' to data type {b}.")
                    End If
                    Return CLng(Math.Truncate(Convert.ToDouble(v, Inv)))
                Case "bit"
                    If TypeOf v Is String Then
                        Dim s = CStr(v).Trim().ToLowerInvariant()
                        If s = "true" Then Return 1L
                        If s = "false" Then Return 0L
                    End If
                    Return If(Convert.ToDouble(v, Inv) <> 0, 1L, 0L)
                Case "decimal", "numeric", "money", "smallmoney"
                    ' The result is a Double, not an exact decimal, and precision is never
                    ' checked, so converting 1234 to decimal(3,1) gives 1234 here, where SQL
                    ' Server raises an arithmetic overflow error.
                    Dim scale = If(b.EndsWith("money"), 4, If(a.Length > 1, a(1), 0))
                    Dim x As Double
                    If TypeOf v Is String AndAlso Not Double.TryParse(CStr(v).Trim(), NumberStyles.Float, Inv, x) Then
                        Throw New SqlError(8114, $"Error converting data type varchar to {b}.")
                    End If
                    If Not TypeOf v Is String Then x = Convert.ToDouble(v, Inv)
                    Return Math.Round(x, scale, MidpointRounding.AwayFromZero)
                Case "float", "real"
                    Return Convert.ToDouble(v, Inv)
                Case "date"
                    Return Format(ToDate(v).Date)
                Case "datetime", "smalldatetime", "datetime2", "datetimeoffset"
                    Return Format(ToDate(v))
                Case "time"
                    Return ToDate(v).ToString("HH:mm:ss.fff", Inv)
                Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "uniqueidentifier"
                    Dim s As String
                    If IsStoredDate(v) OrElse TypeOf v Is Date Then
                        s = DateText(ToDate(v), style)
                    Else
                        s = ToText(v)
                    End If
                    ' Text converted to uniqueidentifier is only upper-cased here, never checked;
                    ' SQL Server rejects text that is not in GUID form.
                    If b = "uniqueidentifier" Then Return s.ToUpperInvariant()
                    ' A character type written without a length is not cut here, while SQL
                    ' Server's CONVERT and CAST give such a type a length of 30.
                    If a.Length > 0 AndAlso a(0) > 0 AndAlso s.Length > a(0) Then s = s.Substring(0, a(0))
                    Return s
                Case "varbinary", "binary", "image"
                    Return ToBytes(v)
                Case Else
                    Throw New SqlError(243, $"Type {typeName} is not a defined system type.")
            End Select
        Catch ex As SqlError When tryOnly
            Return DBNull.Value
        Catch ex As Exception When Not TypeOf ex Is SqlError
            If tryOnly Then Return DBNull.Value
            Throw New SqlError(245, $"Conversion failed when converting the value '{ToText(v)}' to data type {b}.")
        End Try
    End Function

    Private Function DateText(d As Date, style As Integer) As String
        Dim f As String
        Select Case style
            Case 1 : f = "MM/dd/yy"
            Case 101 : f = "MM/dd/yyyy"
            Case 2 : f = "yy.MM.dd"
            Case 102 : f = "yyyy.MM.dd"
            Case 3 : f = "dd/MM/yy"
            Case 103 : f = "dd/MM/yyyy"
            Case 4 : f = "dd.MM.yy"
            Case 104 : f = "dd.MM.yyyy"
            Case 5 : f = "dd-MM-yy"
            Case 105 : f = "dd-MM-yyyy"
            Case 8, 108 : f = "HH:mm:ss"
            Case 10 : f = "MM-dd-yy"
            Case 110 : f = "MM-dd-yyyy"
            Case 11 : f = "yy/MM/dd"
            Case 111 : f = "yyyy/MM/dd"
            Case 12 : f = "yyMMdd"
            Case 112 : f = "yyyyMMdd"
            Case 14, 114 : f = "HH:mm:ss:fff"
            Case 20, 120 : f = "yyyy-MM-dd HH:mm:ss"
            Case 21, 121 : f = "yyyy-MM-dd HH:mm:ss.fff"
            Case 23 : f = "yyyy-MM-dd"
            Case 126, 127 : f = "yyyy-MM-ddTHH:mm:ss.fff"
            Case Else
                Return d.ToString("MMM", Inv) & " " & d.Day.ToString().PadLeft(2) & " " & d.Year & " " &
                    d.ToString("%h", Inv).PadLeft(2) & ":" & d.ToString("mmtt", Inv)
        End Select
        Return d.ToString(f, Inv)
    End Function

    Public Function Part(p As Object) As String
        Select Case CStr(p).ToLowerInvariant()
            Case "yy", "yyyy", "year" : Return "year"
            Case "qq", "q", "quarter" : Return "quarter"
            Case "mm", "m", "month" : Return "month"
            Case "dy", "y", "dayofyear" : Return "dayofyear"
            Case "dd", "d", "day" : Return "day"
            Case "wk", "ww", "week" : Return "week"
            Case "dw", "w", "weekday" : Return "weekday"
            Case "hh", "hour" : Return "hour"
            Case "mi", "n", "minute" : Return "minute"
            Case "ss", "s", "second" : Return "second"
            Case "ms", "millisecond" : Return "millisecond"
        End Select
        Throw New SqlError(155, $"'{p}' is not a recognized datepart option.")
    End Function

    Public Function DatePart(p As String, d As Date) As Long
        Select Case p
            Case "year" : Return d.Year
            Case "quarter" : Return (d.Month - 1) \ 3 + 1
            Case "month" : Return d.Month
            Case "dayofyear" : Return d.DayOfYear
            Case "day" : Return d.Day
            Case "week" : Return (d.DayOfYear - 1 + CInt(New Date(d.Year, 1, 1).DayOfWeek)) \ 7 + 1
            ' The week is fixed to start on Sunday here, whatever the session's DATEFIRST setting,
            ' which SQL Server follows for both weekday and week.
            Case "weekday" : Return CInt(d.DayOfWeek) + 1
            Case "hour" : Return d.Hour
            Case "minute" : Return d.Minute
            Case "second" : Return d.Second
            Case Else : Return d.Millisecond
        End Select
    End Function

    ''' <summary>DATEDIFF: boundaries crossed between a and b.</summary>
    Public Function DateDiff(p As String, a As Date, b As Date) As Long
        Select Case p
            Case "year" : Return b.Year - a.Year
            Case "quarter" : Return (b.Year * 4 + (b.Month - 1) \ 3) - (a.Year * 4 + (a.Month - 1) \ 3)
            Case "month" : Return (b.Year * 12 + b.Month) - (a.Year * 12 + a.Month)
            Case "day", "dayofyear", "weekday" : Return CLng((b.Date - a.Date).TotalDays)
            Case "week" : Return CLng((b.Date.AddDays(-CInt(b.DayOfWeek)) - a.Date.AddDays(-CInt(a.DayOfWeek))).TotalDays) \ 7
            Case "hour" : Return CLng(Math.Floor((Trunc(b, TimeSpan.TicksPerHour) - Trunc(a, TimeSpan.TicksPerHour)).TotalHours))
            Case "minute" : Return CLng(Math.Floor((Trunc(b, TimeSpan.TicksPerMinute) - Trunc(a, TimeSpan.TicksPerMinute)).TotalMinutes))
            Case "second" : Return CLng(Math.Floor((Trunc(b, TimeSpan.TicksPerSecond) - Trunc(a, TimeSpan.TicksPerSecond)).TotalSeconds))
            Case Else : Return CLng(Math.Floor((b - a).TotalMilliseconds))
        End Select
    End Function

    Private Function Trunc(d As Date, unit As Long) As Date
        Return New Date(d.Ticks - d.Ticks Mod unit)
    End Function

    Public Function DateAdd(p As String, n As Long, d As Date) As Date
        Select Case p
            Case "year" : Return d.AddYears(CInt(n))
            Case "quarter" : Return d.AddMonths(CInt(n * 3))
            Case "month" : Return d.AddMonths(CInt(n))
            Case "week" : Return d.AddDays(n * 7)
            Case "hour" : Return d.AddHours(n)
            Case "minute" : Return d.AddMinutes(n)
            Case "second" : Return d.AddSeconds(n)
            Case "millisecond" : Return d.AddMilliseconds(n)
            Case Else : Return d.AddDays(n)
        End Select
    End Function

    ''' <summary>T-SQL name of a SQLite declared type (INTEGER identity columns are int).</summary>
    Public Function TypeName(decl As Object) As String
        If IsNull(decl) Then Return Nothing
        Dim b = Translator.BaseType(CStr(decl))
        Return If(b = "integer", "int", b)
    End Function
End Module

''' <summary>Registers the T_* functions with every SQLite connection opened afterwards.</summary>
Public Module SqlFunctions
    Public Sub RegisterAll()
        For Each t In GetType(SqlFunctions).Assembly.GetTypes()
            If t.IsSubclassOf(GetType(SqliteFunction)) AndAlso Not t.IsAbstract Then SqliteFunction.RegisterFunction(t)
        Next
    End Sub
End Module

''' <summary>Base of the scalar functions: NULL in gives NULL out unless the function says otherwise.</summary>
Public MustInherit Class TFunction
    Inherits SqliteFunction
    Protected Overridable ReadOnly Property NullIn As Boolean = True
    Protected MustOverride Function Run(a As Object()) As Object
    ''' <summary>The last failure inside a function on this thread, reported as itself.</summary>
    <ThreadStatic> Public Shared FunctionError As SqlError
    Public Overrides Function Invoke(args As Object()) As Object
        If NullIn AndAlso args.Any(Function(x) SqlValues.IsNull(x)) Then Return DBNull.Value
        Try
            Dim r = Run(args)
            Return If(r Is Nothing, DBNull.Value, r)
        Catch ex As SqlError
            FunctionError = ex
            Throw New Exception(ex.Message)
        End Try
    End Function
    Protected Shared Function Txt(v As Object) As String
        Return SqlValues.ToText(v)
    End Function
    Protected Shared Function Int(v As Object) As Integer
        Return CInt(Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture))
    End Function
End Class

<SqliteFunction(Name:="T_LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnLen : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return CLng(Txt(a(0)).TrimEnd(" "c).Length)
    End Function
End Class

<SqliteFunction(Name:="T_DATALENGTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnDataLength : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        ' Every character counts as one byte here, since the text is encoded as Latin-1; SQL
        ' Server counts two bytes per character for nchar and nvarchar values.
        Return CLng(SqlValues.ToBytes(a(0)).Length)
    End Function
End Class

<SqliteFunction(Name:="T_LEFT", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnLeft : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Dim s = Txt(a(0))
        Return s.Substring(0, Math.Max(0, Math.Min(s.Length, Int(a(1)))))
    End Function
End Class

<SqliteFunction(Name:="T_RIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnRight : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Dim s = Txt(a(0))
        Dim n = Math.Max(0, Math.Min(s.Length, Int(a(1))))
        Return s.Substring(s.Length - n)
    End Function
End Class

<SqliteFunction(Name:="T_CHARINDEX", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class FnCharIndex : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Dim start = If(a.Length > 2, Math.Max(1, Int(a(2))), 1)
        Dim s = Txt(a(1))
        If start > s.Length Then Return 0L
        Return CLng(s.IndexOf(Txt(a(0)), start - 1, StringComparison.OrdinalIgnoreCase) + 1)
    End Function
End Class

<SqliteFunction(Name:="T_REVERSE", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnReverse : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return New String(Txt(a(0)).Reverse().ToArray())
    End Function
End Class

''' <summary>QUOTENAME(name): [name] with ] doubled; NULL past 128 characters.</summary>
<SqliteFunction(Name:="T_QUOTENAME", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnQuoteName : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Dim s = Txt(a(0))
        Return If(s.Length > 128, Nothing, "[" & s.Replace("]", "]]") & "]")
    End Function
End Class

<SqliteFunction(Name:="T_SPACE", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnSpace : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return New String(" "c, Math.Max(0, Int(a(0))))
    End Function
End Class

<SqliteFunction(Name:="T_REPLICATE", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnReplicate : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return String.Concat(Enumerable.Repeat(Txt(a(0)), Math.Max(0, Int(a(1)))))
    End Function
End Class

<SqliteFunction(Name:="T_CONCAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class FnConcat : Inherits TFunction
    Protected Overrides ReadOnly Property NullIn As Boolean = False
    Protected Overrides Function Run(a As Object()) As Object
        Return String.Concat(a.Select(Function(x) If(SqlValues.IsNull(x), "", Txt(x))))
    End Function
End Class

<SqliteFunction(Name:="T_FORMAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class FnFormat : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Dim culture = New Globalization.CultureInfo(If(a.Length > 2, Txt(a(2)), "en-US"))
        If SqlValues.IsStoredDate(a(0)) Then Return SqlValues.ToDate(a(0)).ToString(Txt(a(1)), culture)
        Return Convert.ToDouble(a(0), Globalization.CultureInfo.InvariantCulture).ToString(Txt(a(1)), culture)
    End Function
End Class

<SqliteFunction(Name:="T_NEWID", Arguments:=0, FuncType:=FunctionType.Scalar)>
Public Class FnNewId : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return Guid.NewGuid().ToString().ToUpperInvariant()
    End Function
End Class

<SqliteFunction(Name:="T_ISNUMERIC", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnIsNumeric : Inherits TFunction
    Protected Overrides ReadOnly Property NullIn As Boolean = False
    Protected Overrides Function Run(a As Object()) As Object
        Dim d As Double
        Return If(Not SqlValues.IsNull(a(0)) AndAlso Double.TryParse(Txt(a(0)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d), 1L, 0L)
    End Function
End Class

<SqliteFunction(Name:="T_ISDATE", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnIsDate : Inherits TFunction
    Protected Overrides ReadOnly Property NullIn As Boolean = False
    Protected Overrides Function Run(a As Object()) As Object
        Dim d As Date
        Return If(TypeOf a(0) Is String AndAlso SqlValues.TryDate(a(0), d), 1L, 0L)
    End Function
End Class

<SqliteFunction(Name:="T_CEILING", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnCeiling : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return Math.Ceiling(Convert.ToDouble(a(0), Globalization.CultureInfo.InvariantCulture))
    End Function
End Class

<SqliteFunction(Name:="T_FLOOR", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnFloor : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return Math.Floor(Convert.ToDouble(a(0), Globalization.CultureInfo.InvariantCulture))
    End Function
End Class

<SqliteFunction(Name:="T_ROUND", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class FnRound : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Dim x = Convert.ToDouble(a(0), Globalization.CultureInfo.InvariantCulture)
        Dim n = If(a.Length > 1, Int(a(1)), 0)
        Dim f = Math.Pow(10, n)
        If a.Length > 2 AndAlso Int(a(2)) <> 0 Then Return Math.Truncate(x * f) / f
        Return Math.Round(x * f, MidpointRounding.AwayFromZero) / f
    End Function
End Class

<SqliteFunction(Name:="T_DATEDIFF", Arguments:=3, FuncType:=FunctionType.Scalar)>
Public Class FnDateDiff : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return SqlValues.DateDiff(SqlValues.Part(a(0)), SqlValues.ToDate(a(1)), SqlValues.ToDate(a(2)))
    End Function
End Class

<SqliteFunction(Name:="T_DATEADD", Arguments:=3, FuncType:=FunctionType.Scalar)>
Public Class FnDateAdd : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return SqlValues.Format(SqlValues.DateAdd(SqlValues.Part(a(0)), CLng(Math.Truncate(Convert.ToDouble(a(1), Globalization.CultureInfo.InvariantCulture))), SqlValues.ToDate(a(2))))
    End Function
End Class

<SqliteFunction(Name:="T_DATEPART", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnDatePart : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return SqlValues.DatePart(SqlValues.Part(a(0)), SqlValues.ToDate(a(1)))
    End Function
End Class

<SqliteFunction(Name:="T_DATENAME", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnDateName : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Dim p = SqlValues.Part(a(0))
        Dim d = SqlValues.ToDate(a(1))
        If p = "month" Then Return d.ToString("MMMM", Globalization.CultureInfo.InvariantCulture)
        If p = "weekday" Then Return d.DayOfWeek.ToString()
        Return SqlValues.DatePart(p, d).ToString()
    End Function
End Class

<SqliteFunction(Name:="T_CONVERT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class FnConvert : Inherits TFunction
    Protected Overrides ReadOnly Property NullIn As Boolean = False
    Protected Overridable ReadOnly Property TryOnly As Boolean = False
    Protected Overrides Function Run(a As Object()) As Object
        Return SqlValues.ConvertTo(Txt(a(0)), a(1), If(a.Length > 2 AndAlso Not SqlValues.IsNull(a(2)), Int(a(2)), 0), TryOnly)
    End Function
End Class

<SqliteFunction(Name:="T_TRYCONVERT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class FnTryConvert : Inherits FnConvert
    Protected Overrides ReadOnly Property TryOnly As Boolean = True
End Class

<SqliteFunction(Name:="T_OBJNAME", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnObjName : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Dim parts = SqlText.Tokenize(Txt(a(0))).Where(Function(t) t.Kind = TokKind.Word OrElse t.Kind = TokKind.Name).ToList()
        Return If(parts.Count = 0, "", parts.Last().Text)
    End Function
End Class

<SqliteFunction(Name:="T_OBJPROP", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnObjProp : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Select Case Txt(a(1)).ToLowerInvariant()
            Case "isusertable", "istable" : Return If(Txt(a(0)) = "U", 1L, 0L)
            Case "isview" : Return If(Txt(a(0)) = "V", 1L, 0L)
            Case "isprocedure" : Return If(Txt(a(0)) = "P", 1L, 0L)
            Case "isscalarfunction" : Return If(Txt(a(0)) = "FN", 1L, 0L)
            Case "istablefunction" : Return If(Txt(a(0)) = "IF" OrElse Txt(a(0)) = "TF", 1L, 0L)
            ' A trigger always gives 0 here, unlike SQL Server's OBJECTPROPERTY, which gives 1 for
            ' a trigger.
            Case "istrigger" : Return 0L
        End Select
        Return Nothing
    End Function
End Class

<SqliteFunction(Name:="T_TYPENAME", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnTypeName : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Return SqlValues.TypeName(a(0))
    End Function
End Class

<SqliteFunction(Name:="T_TYPELEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnTypeLen : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Dim b = SqlValues.TypeName(a(0))
        If Not {"char", "varchar", "nchar", "nvarchar", "binary", "varbinary"}.Contains(b) Then Return If({"text", "ntext", "image"}.Contains(b), CObj(2147483647L), Nothing)
        Dim args = SqlValues.TypeArgs(Txt(a(0)))
        Return CLng(If(args.Length > 0, args(0), 1))
    End Function
End Class

<SqliteFunction(Name:="T_TYPEMAXLEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnTypeMaxLen : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Dim b = SqlValues.TypeName(a(0))
        Dim args = SqlValues.TypeArgs(Txt(a(0)))
        Select Case b
            ' A (max) length goes through Val and reads as 0 here, where SQL Server reports -1.
            Case "char", "varchar", "binary", "varbinary" : Return CLng(If(args.Length > 0, args(0), 1))
            Case "nchar", "nvarchar" : Return CLng(If(args.Length > 0, If(args(0) < 0, -1, args(0) * 2), 2))
            Case "tinyint", "bit" : Return 1L
            Case "smallint" : Return 2L
            Case "int", "real", "smalldatetime", "smallmoney" : Return 4L
            Case "bigint", "float", "datetime", "money" : Return 8L
            ' The result is a fixed 17 bytes here; SQL Server reports 5, 9, 13 or 17 bytes,
            ' depending on the precision.
            Case "decimal", "numeric" : Return 17L
            Case "date" : Return 3L
            Case "uniqueidentifier", "text", "ntext", "image" : Return 16L
        End Select
        Return 8000L
    End Function
End Class

<SqliteFunction(Name:="T_TYPEPREC", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnTypePrec : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Select Case SqlValues.TypeName(a(0))
            Case "decimal", "numeric"
                Dim args = SqlValues.TypeArgs(Txt(a(0)))
                Return CLng(If(args.Length > 0, args(0), 18))
            Case "int" : Return 10L
            Case "bigint" : Return 19L
            Case "smallint" : Return 5L
            Case "tinyint" : Return 3L
            Case "money" : Return 19L
            Case "float" : Return 53L
            Case "real" : Return 24L
        End Select
        Return Nothing
    End Function
End Class

<SqliteFunction(Name:="T_TYPESCALE", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnTypeScale : Inherits TFunction
    Protected Overrides Function Run(a As Object()) As Object
        Select Case SqlValues.TypeName(a(0))
            Case "decimal", "numeric"
                Dim args = SqlValues.TypeArgs(Txt(a(0)))
                Return CLng(If(args.Length > 1, args(1), 0))
            Case "int", "bigint", "smallint", "tinyint" : Return 0L
            Case "money" : Return 4L
        End Select
        Return Nothing
    End Function
End Class

<SqliteFunction(Name:="T_TYPEID", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnTypeId : Inherits TFunction
    Private Shared ReadOnly Ids As New Dictionary(Of String, Long) From {
        {"image", 34}, {"text", 35}, {"uniqueidentifier", 36}, {"date", 40}, {"time", 41}, {"datetime2", 42}, {"tinyint", 48},
        {"smallint", 52}, {"int", 56}, {"smalldatetime", 58}, {"real", 59}, {"money", 60}, {"datetime", 61}, {"float", 62},
        {"ntext", 99}, {"bit", 104}, {"decimal", 106}, {"numeric", 108}, {"smallmoney", 122}, {"bigint", 127},
        {"varbinary", 165}, {"varchar", 167}, {"binary", 173}, {"char", 175}, {"nvarchar", 231}, {"nchar", 239}, {"xml", 241}}
    Protected Overrides Function Run(a As Object()) As Object
        Dim id As Long
        Return If(Ids.TryGetValue(SqlValues.TypeName(a(0)), id), CObj(id), Nothing)
    End Function
End Class
