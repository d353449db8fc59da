''' <summary>
''' Builds culture-dependent input masks, format strings and day boundaries from the shared
''' gCurrentCulture, which SetCurrentCulture assigns and copies onto the thread's UI culture. The
''' mask functions turn pattern letters into "#" digit slots, widening a single-letter day, month or
''' hour field to two slots. The format functions return patterns usable with ToString, and
''' DateTimeMask and DateTimeFormat join the date and time results with a space. DBNumber writes
''' numbers with "." as the decimal separator.
''' </summary>
Public Module LocalizationFunctions
    
    Sub SetCurrentCulture(Optional ByVal strOverrideCulture As String = "")
        Try
            ' An empty override keeps the thread's current culture. An invalid culture name
            ' throws, is logged, and leaves gCurrentCulture unchanged.
            If strOverrideCulture <> "" Then
                gCurrentCulture = New System.Globalization.CultureInfo(strOverrideCulture)
            Else
                gCurrentCulture = System.Threading.Thread.CurrentThread.CurrentCulture
            End If
            System.Threading.Thread.CurrentThread.CurrentUICulture = gCurrentCulture

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "Lanvalor.TT.Common.modGlobals SetCurrentCulture", eErrorLevel.Medium, "", False)
        End Try

    End Sub

    Function DateMask() As String
        DateMask = gCurrentCulture.DateTimeFormat.ShortDatePattern

        ' Example: "M/d/yyyy" becomes "##/##/####", so the day and month each get two slots even
        ' when the pattern uses one letter.
        If CountInString(DateMask, "d") = 1 Then
            DateMask = Replace(DateMask, "d", "##")
        Else
            DateMask = Replace(DateMask, "d", "#")
        End If
        If CountInString(DateMask, "M") = 1 Then
            DateMask = Replace(DateMask, "M", "##")
        Else
            DateMask = Replace(DateMask, "M", "#")
        End If
        DateMask = Replace(DateMask, "y", "#")
    End Function

    Function TimeMask() As String
        TimeMask = gCurrentCulture.DateTimeFormat.ShortTimePattern
        ' Rewriting "h" as "H" first turns 12-hour patterns into a 24-hour field, widened below. The H
        ' count below must see the rewritten text.
        TimeMask = Replace(TimeMask, "h", "H")
        If CountInString(TimeMask, "H") = 1 Then
            TimeMask = Replace(TimeMask, "H", "##")
        Else
            TimeMask = Replace(TimeMask, "H", "#")
        End If
        ' Example: "h:mm tt" ends as "##:## ", with the AM/PM letters removed and the space before
        ' them kept.
        TimeMask = Replace(TimeMask, "m", "#")
        TimeMask = Replace(TimeMask, "t", "")
    End Function

    Function DateTimeMask() As String
        DateTimeMask = DateMask() + " " + TimeMask()
    End Function

    Function ShortDateFormat() As String
        ShortDateFormat = gCurrentCulture.DateTimeFormat.ShortDatePattern
    End Function

    Function DateTimeFormat() As String
        DateTimeFormat = ShortDateFormat() + " " + TimeFormat()
    End Function

    Function TimeFormat() As String
        TimeFormat = gCurrentCulture.DateTimeFormat.ShortTimePattern
        TimeFormat = Replace(TimeFormat, "h", "H")
        If CountInString(TimeFormat, "H") = 1 Then
            TimeFormat = Replace(TimeFormat, "H", "HH")
        End If
        TimeFormat = Replace(TimeFormat, "t", "")
    End Function

    Function NumberFormat(Optional ByVal intDecimalPlaces As Integer = -1) As String
        NumberFormat = "#,##0"
        ' Omitting the argument or passing -1 uses the culture's decimal digits; 2 gives
        ' "#,##0.00" and 0 gives "#,##0".
        If intDecimalPlaces = -1 Then
            intDecimalPlaces = gCurrentCulture.NumberFormat.NumberDecimalDigits
        End If
        If intDecimalPlaces > 0 Then
            NumberFormat = NumberFormat + "."
            For i As Integer = 1 To intDecimalPlaces
                NumberFormat = NumberFormat + "0"
            Next
        End If
    End Function

    Function EndOfDate(ByVal pDate As DateTime) As DateTime
        Dim dteReturn As DateTime
        dteReturn = DateSerial(pDate.Year, pDate.Month, pDate.Day)
        ' The result is 23:59:59 of the same day, with no fractional seconds.
        dteReturn = dteReturn.AddHours(23)
        dteReturn = dteReturn.AddMinutes(59)
        dteReturn = dteReturn.AddSeconds(59)
        Return dteReturn
    End Function

    Function StartOfDate(ByVal pDate As DateTime) As DateTime
        Return DateSerial(pDate.Year, pDate.Month, pDate.Day)
    End Function

    Function DBNumber(ByVal pNumber As Single) As String
        DBNumber = pNumber.ToString(gCurrentCulture)
        ' Example: in a culture with "," decimals and "." grouping, 1.5 formats as "1,5" and is
        ' returned as "1.5".
        If gCurrentCulture.NumberFormat.NumberGroupSeparator = "," Then
            DBNumber = Replace(DBNumber, gCurrentCulture.NumberFormat.NumberGroupSeparator, "")
        End If
        If gCurrentCulture.NumberFormat.NumberDecimalSeparator <> "." Then
            DBNumber = Replace(DBNumber, gCurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        End If
    End Function

End Module
