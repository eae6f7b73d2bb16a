' Converts between a packed date-time held in a Double, whose digits read yyyyMMddHHmmss (or
' yyyyMMddHHmm), and its parts, strings and Date values. The readers turn the number into digit
' text with Str and Trim and cut fixed positions from it, so the year must start at the first
' character. The builders go the other way: each part is multiplied by its power of ten and the
' results are added. In the methods with an On Error handler, a runtime error returns the zero or
' empty value they started with.
Option Compare Text
Option Explicit On

Public Module M_DataHora
    '
    Public Function DataHora2Ano(ByVal theDATAHORA As Double) As Long     '
        On Error GoTo DataHora2Ano_Error
        '
        DataHora2Ano = 0
        '
        Dim xDataHora As String

        xDataHora = Trim(Str(theDATAHORA))
        '
        If Len(xDataHora) < 12 Then Exit Function
        ' Values under 12 digits give 0; otherwise the first four digits are the year, so digit
        ' text 123456789012 gives 1234.
        DataHora2Ano = Val(Left(xDataHora, 4))

        Exit Function
        '
DataHora2Ano_Error:
        Exit Function
    End Function
    Public Function DataHora2Mes(ByVal theDATAHORA As Double) As Long     '
        On Error GoTo DataHora2Mes_Error
        '
        DataHora2Mes = 0
        '
        Dim xDataHora As String

        xDataHora = Trim(Str(theDATAHORA))
        '
        If Len(xDataHora) < 12 Then Exit Function
        DataHora2Mes = Val(Mid(xDataHora, 5, 2))

        Exit Function
        '
DataHora2Mes_Error:
        Exit Function
    End Function
    Public Function DataHora2Dia(ByVal theDATAHORA As Double) As Long     '
        On Error GoTo DataHora2Dia_Error
        '
        DataHora2Dia = 0
        '
        Dim xDataHora As String

        xDataHora = Trim(Str(theDATAHORA))
        '
        If Len(xDataHora) >= 12 Then
            DataHora2Dia = Val(Mid(xDataHora, 7, 2))
        Else
            If Len(xDataHora) < 7 Then Exit Function
            If Len(xDataHora) = 7 Then
                xDataHora = "0" & xDataHora
            End If
            DataHora2Dia = Val(Left(Right(xDataHora, 8), 2))
        End If

        Exit Function
        '
DataHora2Dia_Error:
        Exit Function
    End Function
    Public Function DataHora2Hora(ByVal theDATAHORA As Double) As Long     '
        On Error GoTo DataHora2Hora_Error
        '
        DataHora2Hora = 0
        '
        Dim xDataHora As String

        xDataHora = Trim(Str(theDATAHORA))
        '

        If Len(xDataHora) >= 12 Then
            DataHora2Hora = Val(Mid(xDataHora, 9, 2))
        Else
            ' Full values take digits 9-10; short ones are read as right-aligned HHmmss, so 93000
            ' becomes 093000 and gives 9, and fewer than 5 digits give 0.
            If Len(xDataHora) < 5 Then Exit Function

            If Len(xDataHora) = 5 Then xDataHora = "0" & xDataHora

            DataHora2Hora = Val(Left(Right(xDataHora, 6), 2))
        End If

        Exit Function
        '
DataHora2Hora_Error:
        Exit Function
    End Function
    Public Function DataHora2Minuto(ByVal theDATAHORA As Double) As Long     '
        On Error GoTo DataHora2Minuto_Error
        '
        DataHora2Minuto = 0
        '
        Dim xDataHora As String
        xDataHora = Trim(Str(theDATAHORA))
        ' Full values take digits 11-12; short ones are read as right-aligned mmss, so 530 becomes
        ' 0530 and gives 5, and fewer than 3 digits give 0.
        If Len(xDataHora) >= 12 Then
            DataHora2Minuto = Val(Mid(xDataHora, 11, 2))
        Else
            If Len(xDataHora) < 3 Then Exit Function
            If Len(xDataHora) = 3 Then xDataHora = "0" & xDataHora

            DataHora2Minuto = Val(Left(Right(xDataHora, 4), 2))
        End If

        Exit Function
        '
DataHora2Minuto_Error:
        Exit Function
    End Function
    Public Function DataHora2Segundo(ByVal theDATAHORA As Double) As Long     '
        On Error GoTo DataHora2Segundo_Error
        '
        DataHora2Segundo = 0
        '
        Dim xDataHora As String

        xDataHora = Trim(Str(theDATAHORA))
        ' Only a 14-digit value reads positions 13-14. Anything shorter, including a 12-digit
        ' value, takes the Else branch and returns its last two digits, with a single digit padded
        ' first.
        If Len(xDataHora) >= 14 Then
            DataHora2Segundo = Val(Mid(xDataHora, 13, 2))
        Else
            If Len(xDataHora) < 1 Then Exit Function
            If Len(xDataHora) = 1 Then xDataHora = "0" & xDataHora

            DataHora2Segundo = Val(Left(Right(xDataHora, 2), 2))
        End If

        Exit Function
        '
DataHora2Segundo_Error:
        Exit Function
    End Function
    Public Function DataHora2DateStr(ByVal theDATAHORA As Double, Optional ByVal theDateSep As String = "-") As String     '
        On Error GoTo DataHora2DateStr_Error
        '
        DataHora2DateStr = ""
        '
        Dim xDataHora As String
        '
        xDataHora = Trim(Str(theDATAHORA))
        ' Only the date digits of a 14-digit value are kept. The Mid calls read positions 1-8
        ' either way, so 12345678 with the default separator gives 1234-56-78.
        If Len(xDataHora) >= 14 Then
            xDataHora = Left(xDataHora, 8)
        End If

        Dim xData As String

        xData = Left(xDataHora, 4) _
                & theDateSep _
                & Mid(xDataHora, 5, 2) _
                & theDateSep _
                & Mid(xDataHora, 7, 2)

        DataHora2DateStr = xData

        Exit Function
        '
DataHora2DateStr_Error:
        Exit Function
    End Function
    Public Function DataHora2DateTimeStr(ByVal theDATAHORA As Double, Optional ByVal theDateSep As String = "-") As String     '
        On Error GoTo DataHora2DateTimeStr_Error
        '
        DataHora2DateTimeStr = ""
        '
        Dim xDataHora As String
        xDataHora = Trim(Str(theDATAHORA))
        ' Seconds are dropped, so digit text 123456789012 gives 1234-56-78 90:12. Positions past
        ' the end of a short value give empty pieces rather than an error.
        If Len(xDataHora) >= 14 Then
            xDataHora = Left(xDataHora, 12)
        End If

        Dim xData As String
        xData = Trim(Left(xDataHora, 4)) _
                & theDateSep _
                & Trim(Mid(xDataHora, 5, 2)) _
                & theDateSep _
                & Trim(Mid(xDataHora, 7, 2)) _
                & " " _
                & Trim(Mid(xDataHora, 9, 2)) _
                & ":" _
                & Trim(Mid(xDataHora, 11, 2))

        DataHora2DateTimeStr = xData

        Exit Function
        '
DataHora2DateTimeStr_Error:
        Exit Function
    End Function
    Public Function DataHora2Time(ByVal theDATAHORA As Double) As Long     '
        On Error GoTo DataHora2Time_Error
        '
        Dim xDataHora As String
        xDataHora = Trim(Str(theDATAHORA))

        If Len(xDataHora) >= 14 Then
            xDataHora = Left(xDataHora, 12)
        End If

        ' Minutes since midnight: hour and minute digits 1030 give 10*60+30 = 630. A value of 8
        ' digits or fewer leaves both Mid calls empty, and Val turns them into 0.
        DataHora2Time =
            (Val(Mid(xDataHora, 9, 2)) * 60) _
            + Val(Mid(xDataHora, 11, 2))


        Exit Function
        '
DataHora2Time_Error:
        Exit Function
    End Function
    Public Function DateValue2DataHora _
(ByVal theData As Long,
 Optional ByVal hora As Long = 0, Optional ByVal minuto As Long = 0, Optional ByVal segundo As Long = 0) _
                        As Double     '
        ' theData is shifted six places left to make room for HHmmss, so 12345678 with hora 9 and
        ' minuto 5 gives 12345678090500. The parts are not range-checked, so a minuto of 75 spills
        ' into the hour digits.
        On Error GoTo DateValue2DataHora_Error
        '
        DateValue2DataHora = 0
        '
        DateValue2DataHora = (theData * 1000000) + (hora * 10000) + (minuto * 100) + (segundo * 1)

        Exit Function
        '
DateValue2DataHora_Error:
        Exit Function
    End Function
    '
    Public Function Date2Str(ByVal theDate As Date) As String
        '
        Date2Str = ""
        '
        If IsDate(theDate) Then
            ' The year comes from Str and is not zero-padded, unlike month and day, so a year
            ' below 1000 gives fewer than four digits.
            Date2Str = Trim(Str(theDate.Year)) _
            & "-" _
            & Format(theDate.Month, "00") _
            & "-" _
            & Format(theDate.Day, "00")
        End If
    End Function

    Public Function DateStr2DataHora _
(ByVal theData As String, Optional ByVal hora As Long = 0, Optional ByVal minuto As Long = 0, Optional ByVal segundo As Long = 0) _
                        As Double     '
        On Error GoTo DateValue2DataHora_Error
        '
        DateStr2DataHora = 0
        '
        If IsDate(theData) Then
            ' Text that CDate can parse under the current culture is rewritten as yyyy-MM-dd
            ' first; other text is used as given.
            theData = _
                Format(CDate(theData).Year, "0000") _
                & "-" _
                & Format(CDate(theData).Month, "00") _
                & "-" _
                & Format(CDate(theData).Day, "00")
        End If

        ' Removing dashes and dots leaves plain digits, so 1234.56.78 becomes 12345678. Val reads
        ' only the leading digits, so any other separator cuts the date short.
        theData = Replace(theData, "-", "")
        theData = Replace(theData, ".", "")

        DateStr2DataHora = (Val(theData) * 1000000) + (hora * 10000) + (minuto * 100) + (segundo * 1)

        Exit Function
        '
DateValue2DataHora_Error:
        Exit Function
    End Function

    Public Function DateParts2DataHora _
(ByVal theYear As Long, Optional ByVal theMonth As Long = 0, Optional ByVal theDay As Long = 0, Optional ByVal hora As Long = 0, Optional ByVal minuto As Long = 0, Optional ByVal segundo As Long = 0) _
                        As Double     '
        ' Each part gets its own decimal slot, with the year in the top four of fourteen digits:
        ' year 1234, month 5, day 6 and hora 7 give 12340506070000.
        On Error GoTo DateValue2DataHora_Error
        '
        DateParts2DataHora = 0
        '
        DateParts2DataHora = (theYear * 10000000000) + (theMonth * 100000000) + (theDay * 1000000) + (hora * 10000) + (minuto * 100) + (segundo * 1)

        Exit Function
        '
DateValue2DataHora_Error:
        Exit Function
    End Function

End Module
