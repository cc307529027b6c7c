' Stand-in for the PMBAS2 COM library (Misc). Only the calendar week LohnEx asks for is here.
Option Strict Off

Namespace PMBAS2

    Public Class Misc
        ''' <summary>Calendar week (KW) after DIN 1355 / ISO 8601: weeks start on Monday, week 1 holds the first Thursday.</summary>
        Public Function fktAllKW(ByVal Datum As Date) As Integer
            Dim thursday As Date = Datum.Date.AddDays(3 - (CInt(Datum.DayOfWeek) + 6) Mod 7)
            Return (thursday.DayOfYear - 1) \ 7 + 1
        End Function
    End Class

End Namespace
