''' <summary>
''' Converts between DateTime values and a pair of strings: an eight-character date laid out as
''' year, month and day, and a time of hours, minutes and seconds. DateTime.MinValue is the empty
''' value in both directions. The two getters turn it into "0", and the eight-character length check
''' sends a "0" date back to MinValue, so an empty value survives a round trip.
''' </summary>
Public Class ConversionUtils
    Public Shared Function SecureConvertDateTime([date] As String, time As String) As DateTime
        Dim dateTime As DateTime = DateTime.MinValue

        ' Only lengths are checked here, so non-numeric text of the right length still makes
        ' ConvertDateTime throw.
        If Not String.IsNullOrEmpty([date]) AndAlso Not String.IsNullOrEmpty(time) AndAlso [date].Length = 8 AndAlso time.Length >= 1 Then
            dateTime = ConvertDateTime([date], time)
        End If

        Return dateTime
    End Function

    Public Shared Function ConvertDateTime([date] As String, time As String) As DateTime
        If [date].Length <> 8 Then
            Return Date.MinValue
        End If

        Dim year = Integer.Parse([date].Substring(0, 4))
        Dim month = Integer.Parse([date].Substring(4, 2))
        Dim day = Integer.Parse([date].Substring(6, 2))
        Dim hours = 0
        Dim minutes = 0
        Dim seconds = 0

        ' Three- to six-digit times are HHmmss that may have lost their leading zeros: "93000"
        ' becomes "093000", which is 09:30:00, and "930" becomes "000930", which is 00:09:30.
        If time.Length >= 3 Then
            If time.Length < 6 Then
                time = time.PadLeft(6, "0"c)
            End If
            hours = Integer.Parse(time.Substring(0, 2))
            minutes = Integer.Parse(time.Substring(2, 2))
            seconds = Integer.Parse(time.Substring(4, 2))
        ElseIf time.Length >= 1 Then
            ' One or two characters are read as the hour alone: "7" becomes "07", which is
            ' 07:00:00, and "14" gives 14:00:00.
            If time.Length = 1 Then
                time = "0" & time
            End If
            hours = Integer.Parse(time.Substring(0, 2))
            minutes = 0
            seconds = 0
        End If

        ' An empty time leaves all three parts at zero, which gives midnight; out-of-range parts
        ' make the DateTime constructor throw.
        Dim dateTime = New DateTime(year, month, day, hours, minutes, seconds)

        Return dateTime
    End Function

    Public Shared Function GetTimeFromDateTime(dateTime As DateTime) As String
        If dateTime <> DateTime.MinValue Then
            Return dateTime.ToString("HHmmss")
        Else
            Return "0"
        End If
    End Function

    Public Shared Function GetDateFromDateTime(dateTime As DateTime) As String
        If dateTime <> DateTime.MinValue Then
            Return dateTime.ToString("yyyyMMdd")
        Else
            Return "0"
        End If
    End Function
End Class
