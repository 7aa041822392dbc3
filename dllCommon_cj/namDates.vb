' namDates: date helpers, part of the maker's common library dllCommon_cj, written from its callers.
Public Module namDates
    '日期转 "yyyy-MM-dd HH:mm:ss"
    Public Function DateToStr_s(ByVal dDate As Date) As String
        Return dDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
    End Function
End Module
