' Stand-in for SQL Server: the SQLite side. Opens connections that know the T-SQL functions the
' suite's SQL calls, and creates a fresh database from db/schema.sql and the data files
' (db/data.sql, and db/example.sql for the example rows).
Imports System.Globalization
Imports Microsoft.Data.Sqlite

Module Database

    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Sub Create(path As String, schemaFile As String, dataFile As String)
        If IO.File.Exists(path) Then IO.File.Delete(path)
        Dim dir As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))
        IO.Directory.CreateDirectory(dir)
        Using cn As SqliteConnection = Open(path)
            For Each f As String In (schemaFile & "," & dataFile).Split(","c)
                If f = "" OrElse Not IO.File.Exists(f) Then Continue For
                For Each stmt As String In TSql.Translate(IO.File.ReadAllText(f), True)
                    Using cmd As SqliteCommand = cn.CreateCommand()
                        cmd.CommandText = stmt
                        Try
                            cmd.ExecuteNonQuery()
                        Catch ex As SqliteException
                            Throw New Exception(IO.Path.GetFileName(f) & ": " & ex.Message & vbLf & stmt, ex)
                        End Try
                    End Using
                Next
            Next
        End Using
    End Sub

    Function Open(path As String) As SqliteConnection
        Dim cn As New SqliteConnection("Data Source=" & path & ";Default Timeout=30;Pooling=False")
        cn.Open()
        Using cmd As SqliteCommand = cn.CreateCommand()
            cmd.CommandText = "PRAGMA journal_mode=WAL; PRAGMA busy_timeout=30000;"
            cmd.ExecuteNonQuery()
        End Using
        cn.CreateFunction(Of Object)("GETDATE", Function(a() As Object) Now.ToString(DateFormat, Inv))
        cn.CreateFunction(Of Object)("GETUTCDATE", Function(a() As Object) Date.UtcNow.ToString(DateFormat, Inv))
        cn.CreateFunction(Of Object)("NEWID", Function(a() As Object) Guid.NewGuid().ToString().ToUpperInvariant())
        cn.CreateFunction(Of Object)("LEN", Function(a() As Object) If(a(0) Is Nothing, Nothing, CObj(CLng(Str(a(0)).TrimEnd().Length))))
        ' DATALENGTH counts two bytes per character for every non-binary value, numbers included,
        ' so DATALENGTH('abc') gives 6 here, where SQL Server gives 3 for varchar text and 4 for
        ' an int.
        cn.CreateFunction(Of Object)("DATALENGTH", Function(a() As Object) If(a(0) Is Nothing, Nothing, CObj(CLng(If(TypeOf a(0) Is Byte(), CType(a(0), Byte()).Length, Str(a(0)).Length * 2)))))
        cn.CreateFunction(Of Object)("YEAR", Function(a() As Object) DatePartOf("yy", a(0)))
        cn.CreateFunction(Of Object)("MONTH", Function(a() As Object) DatePartOf("mm", a(0)))
        cn.CreateFunction(Of Object)("DAY", Function(a() As Object) DatePartOf("dd", a(0)))
        cn.CreateFunction(Of Object)("DATEPART", Function(a() As Object) DatePartOf(Str(a(0)), a(1)))
        cn.CreateFunction(Of Object)("DATEADD", Function(a() As Object) DateAddOf(Str(a(0)), a(1), a(2)))
        cn.CreateFunction(Of Object)("DATEDIFF", Function(a() As Object) DateDiffOf(Str(a(0)), a(1), a(2)))
        cn.CreateFunction(Of Object)("LEFT_", Function(a() As Object) If(a(0) Is Nothing, Nothing, CObj(Left(Str(a(0)), CInt(a(1))))))
        cn.CreateFunction(Of Object)("RIGHT_", Function(a() As Object) If(a(0) Is Nothing, Nothing, CObj(Right(Str(a(0)), CInt(a(1))))))
        cn.CreateFunction(Of Object)("CHARINDEX", Function(a() As Object) CharIndex(a))
        cn.CreateFunction(Of Object)("ISNUMERIC", Function(a() As Object) CObj(If(a(0) IsNot Nothing AndAlso Double.TryParse(Str(a(0)), NumberStyles.Any, Inv, Nothing), 1L, 0L)))
        cn.CreateFunction(Of Object)("REPLICATE", Function(a() As Object) If(a(0) Is Nothing, Nothing, CObj(String.Concat(Enumerable.Repeat(Str(a(0)), Math.Max(0, CInt(a(1))))))))
        cn.CreateFunction(Of Object)("NCHAR", Function(a() As Object) If(a(0) Is Nothing, Nothing, CObj(ChrW(CInt(a(0))).ToString())))
        cn.CreateFunction(Of Object)("SPACE", Function(a() As Object) CObj(New String(" "c, Math.Max(0, CInt(a(0))))))
        cn.CreateFunction(Of Object)("CONVERT_", Function(a() As Object) ConvertTo(Str(a(0)), a(1), If(a.Length > 2, a(2), Nothing)))
        Return cn
    End Function

    Function Str(v As Object) As String
        If v Is Nothing Then Return Nothing
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
        Return Convert.ToString(v, Inv)
    End Function

    ''' <summary>Reads the stored forms of a date: text in several layouts, or a number of days.</summary>
    Function ToDate(v As Object, ByRef d As Date) As Boolean
        If v Is Nothing Then Return False
        If TypeOf v Is Date Then d = CDate(v) : Return True
        If TypeOf v Is Long OrElse TypeOf v Is Double Then
            d = New Date(1900, 1, 1).AddDays(Convert.ToDouble(v))
            Return True
        End If
        Dim s As String = Str(v).Trim()
        Dim formats() As String = {DateFormat, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyyMMdd", "yyyyMMdd HH:mm:ss",
            "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fff", "dd-MM-yyyy", "dd/MM/yyyy", "dd-MM-yyyy HH:mm:ss", "dd/MM/yyyy HH:mm:ss", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss"}
        Return Date.TryParseExact(s, formats, Inv, DateTimeStyles.AllowWhiteSpaces, d)
    End Function

    Private Function PartOf(part As String) As String
        Select Case part.Trim("'"c, " "c).ToLowerInvariant()
            Case "yy", "yyyy", "year" : Return "yy"
            Case "mm", "m", "month" : Return "mm"
            ' dy, y and dayofyear give the day of the month in DATEPART here, while SQL Server
            ' gives the day of the year (1 to 366); for DATEADD and DATEDIFF both treat them as
            ' days.
            Case "dd", "d", "day", "dy", "y", "dayofyear" : Return "dd"
            Case "hh", "hour" : Return "hh"
            Case "mi", "n", "minute" : Return "mi"
            Case "ss", "s", "second" : Return "ss"
            Case "wk", "ww", "week" : Return "wk"
            Case "dw", "weekday" : Return "dw"
            Case "qq", "q", "quarter" : Return "qq"
            Case Else : Return "ms"
        End Select
    End Function

    Function DatePartOf(part As String, v As Object) As Object
        Dim d As Date
        If Not ToDate(v, d) Then Return Nothing
        Select Case PartOf(part)
            Case "yy" : Return CLng(d.Year)
            Case "mm" : Return CLng(d.Month)
            Case "dd" : Return CLng(d.Day)
            Case "hh" : Return CLng(d.Hour)
            Case "mi" : Return CLng(d.Minute)
            Case "ss" : Return CLng(d.Second)
            Case "wk" : Return CLng(Inv.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday))
            Case "dw" : Return CLng(d.DayOfWeek) + 1
            Case "qq" : Return CLng((d.Month - 1) \ 3 + 1)
            Case Else : Return CLng(d.Millisecond)
        End Select
    End Function

    Function DateAddOf(part As String, n As Object, v As Object) As Object
        Dim d As Date
        If n Is Nothing OrElse Not ToDate(v, d) Then Return Nothing
        Dim k As Double = Convert.ToDouble(n, Inv)
        Select Case PartOf(part)
            Case "yy" : d = d.AddYears(CInt(k))
            Case "qq" : d = d.AddMonths(CInt(k) * 3)
            Case "mm" : d = d.AddMonths(CInt(k))
            Case "wk" : d = d.AddDays(k * 7)
            Case "hh" : d = d.AddHours(k)
            Case "mi" : d = d.AddMinutes(k)
            Case "ss" : d = d.AddSeconds(k)
            Case "ms" : d = d.AddMilliseconds(k)
            Case Else : d = d.AddDays(k)
        End Select
        Return d.ToString(DateFormat, Inv)
    End Function

    Function DateDiffOf(part As String, a As Object, b As Object) As Object
        Dim d1, d2 As Date
        If Not ToDate(a, d1) OrElse Not ToDate(b, d2) Then Return Nothing
        Select Case PartOf(part)
            Case "yy" : Return CLng(d2.Year - d1.Year)
            Case "qq" : Return CLng((d2.Year - d1.Year) * 4 + ((d2.Month - 1) \ 3 - (d1.Month - 1) \ 3))
            Case "mm" : Return CLng((d2.Year - d1.Year) * 12 + d2.Month - d1.Month)
            ' Weeks, hours, minutes and seconds are whole elapsed units here, while SQL Server
            ' counts boundaries crossed: from 10:59 to 11:01 this gives 0 hours where SQL Server
            ' gives 1, and Saturday to Sunday gives 0 weeks where SQL Server gives 1.
            Case "wk" : Return CLng(Math.Floor((d2.Date - d1.Date).TotalDays / 7))
            Case "hh" : Return CLng(Math.Floor((d2 - d1).TotalHours))
            Case "mi" : Return CLng(Math.Floor((d2 - d1).TotalMinutes))
            Case "ss" : Return CLng(Math.Floor((d2 - d1).TotalSeconds))
            Case "ms" : Return CLng((d2 - d1).TotalMilliseconds)
            Case Else : Return CLng((d2.Date - d1.Date).TotalDays)
        End Select
    End Function

    Private Function CharIndex(a() As Object) As Object
        If a(0) Is Nothing OrElse a(1) Is Nothing Then Return Nothing
        Dim start As Integer = If(a.Length > 2 AndAlso a(2) IsNot Nothing, Math.Max(1, CInt(a(2))), 1)
        Dim s As String = Str(a(1))
        If start > s.Length Then Return 0L
        Return CLng(s.IndexOf(Str(a(0)), start - 1, StringComparison.OrdinalIgnoreCase) + 1)
    End Function

    ''' <summary>CONVERT(type, value[, style]) and CAST(value AS type).</summary>
    Function ConvertTo(type As String, v As Object, style As Object) As Object
        If v Is Nothing Then Return Nothing
        Dim t As String = type.ToLowerInvariant()
        Dim d As Date
        If t.StartsWith("date") OrElse t.StartsWith("smalldatetime") Then
            If Not ToDate(v, d) Then Return Nothing
            Return If(t = "date", d.Date, d).ToString(DateFormat, Inv)
        ElseIf t.Contains("char") OrElse t.Contains("text") Then
            Dim s As String
            If style IsNot Nothing AndAlso Not TypeOf v Is Long AndAlso ToDate(v, d) Then
                Dim fmt As String
                Select Case CInt(style)
                    Case 101 : fmt = "MM/dd/yyyy"
                    Case 103 : fmt = "dd/MM/yyyy"
                    Case 104 : fmt = "dd.MM.yyyy"
                    Case 105 : fmt = "dd-MM-yyyy"
                    Case 108 : fmt = "HH:mm:ss"
                    Case 112 : fmt = "yyyyMMdd"
                    Case 23 : fmt = "yyyy-MM-dd"
                    Case 120 : fmt = "yyyy-MM-dd HH:mm:ss"
                    Case Else : fmt = DateFormat
                End Select
                s = d.ToString(fmt, Inv)
            Else
                s = Str(v)
            End If
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(t, "\((\d+)\)")
            ' This only cuts text to the length given, while SQL Server also pads char(n) and
            ' nchar(n) with spaces up to n, and cuts a varchar with no length to 30 characters.
            If m.Success AndAlso s.Length > CInt(m.Groups(1).Value) Then s = s.Substring(0, CInt(m.Groups(1).Value))
            Return s
        ElseIf t.Contains("int") OrElse t = "bit" Then
            Dim x As Double
            If TypeOf v Is Long Then Return v
            ' Text such as '1.5' truncates to 1 and unreadable text gives NULL, where SQL Server
            ' fails the conversion; bit keeps the number itself (5 stays 5) where SQL Server gives
            ' 1.
            If Double.TryParse(Str(v), NumberStyles.Any, Inv, x) Then Return CLng(Math.Truncate(x))
            Return Nothing
        Else
            Dim x As Double
            If Double.TryParse(Str(v), NumberStyles.Any, Inv, x) Then Return x
            Return Nothing
        End If
    End Function

End Module
