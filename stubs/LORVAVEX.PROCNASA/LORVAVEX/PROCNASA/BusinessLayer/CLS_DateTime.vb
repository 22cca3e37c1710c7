' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime: date helpers.
Imports System.Globalization

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_DateTime
        Private Shared ReadOnly Formats As String() = {"yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd",
            "dd/MM/yyyy HH:mm:ss", "dd/MM/yyyy", "yyyyMMdd HH:mm:ss", "yyyyMMddHHmmss", "yyyyMMdd"}

        ''' <summary>The short date pattern of the current culture, e.g. "dd/MM/yyyy".</summary>
        Public Shared ReadOnly Property GetCurrentDateFormatsCustom As String
            Get
                Return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
            End Get
        End Property

        ''' <summary>The date in one of the interchange layouts (ISO, dd/MM/yyyy, yyyyMMdd, with or without time).</summary>
        Public Shared Function ParseExact(Value As String) As DateTime
            Return DateTime.ParseExact(Value.Trim(), Formats, CultureInfo.InvariantCulture, DateTimeStyles.None)
        End Function

        ''' <summary>The Spanish (Mexico) name of the month 1-12, capitalised.</summary>
        Public Shared Function GetMonthName_ESMX(Month As Integer) As String
            Dim name = New CultureInfo("es-MX").DateTimeFormat.GetMonthName(Month)
            Return Char.ToUpper(name(0)) & name.Substring(1)
        End Function
    End Class
End Namespace
