''' <summary>
''' Formats and number checks shared by the conversion, the EDEXML data and the validator.
''' </summary>
Friend Module Algemeen

    ''' <summary>Time stamp of the start and stop entries in the logs.</summary>
    Friend Const LvsDbDatumTijdFormaat As String = "yyyy-MM-dd HH:mm:ss"

    ''' <summary>Dates as the user reads them, in the business-rule messages.</summary>
    Friend Const LvsGUIDatumFormaat As String = "dd-MM-yyyy"

    ''' <summary>An xs:dateTime, for the school's aanmaakdatum.</summary>
    Friend Const XMLDatumTijdFormaat As String = "yyyy'-'MM'-'dd'T'HH':'mm':'ss"

    ''' <summary>
    ''' Nine digits whose first eight, weighted 9 down to 2, less the last digit, make a multiple
    ''' of 11.
    ''' </summary>
    Friend Function IsSofinummer(ByVal nummer As String) As Boolean
        Return ElfProef(nummer, -1, 0)
    End Function

    ''' <summary>
    ''' Nine digits whose first eight, weighted 9 down to 2, plus the last digit, leave 5 when
    ''' divided by 11.
    ''' </summary>
    Friend Function IsOnderwijsnummer(ByVal nummer As String) As Boolean
        Return ElfProef(nummer, 1, 5)
    End Function

    Private Function ElfProef(ByVal nummer As String, ByVal gewichtLaatste As Integer, ByVal rest As Integer) As Boolean
        If Not System.Text.RegularExpressions.Regex.IsMatch(nummer, "^[0-9]{9}$") Then Return False
        Dim som As Integer = 0
        For i As Integer = 0 To 7
            som += (9 - i) * CInt(nummer.Substring(i, 1))
        Next
        som += gewichtLaatste * CInt(nummer.Substring(8, 1))
        Return ((som Mod 11) + 11) Mod 11 = rest
    End Function

End Module
