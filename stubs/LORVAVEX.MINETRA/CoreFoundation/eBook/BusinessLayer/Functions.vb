' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Functions (amount in words). It is
' kept in a module so that the data layer's module eBOOK.DataLayer.Functions, which many files reach by its bare name while they
' import both layers, keeps that name.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Module BusinessLayerFunctions
        Public NotInheritable Class Functions
            Private Shared ReadOnly Unidades As String() = {"", "UN", "DOS", "TRES", "CUATRO", "CINCO", "SEIS", "SIETE", "OCHO", "NUEVE", "DIEZ", "ONCE", "DOCE", "TRECE",
                "CATORCE", "QUINCE", "DIECISEIS", "DIECISIETE", "DIECIOCHO", "DIECINUEVE", "VEINTE", "VEINTIUN", "VEINTIDOS", "VEINTITRES", "VEINTICUATRO", "VEINTICINCO",
                "VEINTISEIS", "VEINTISIETE", "VEINTIOCHO", "VEINTINUEVE"}
            Private Shared ReadOnly Decenas As String() = {"", "", "", "TREINTA", "CUARENTA", "CINCUENTA", "SESENTA", "SETENTA", "OCHENTA", "NOVENTA"}
            Private Shared ReadOnly Centenas As String() = {"", "CIENTO", "DOSCIENTOS", "TRESCIENTOS", "CUATROCIENTOS", "QUINIENTOS", "SEISCIENTOS", "SETECIENTOS", "OCHOCIENTOS", "NOVECIENTOS"}

            ''' <summary>The amount in Spanish words with its cents, as printed on Mexican invoices: 1250.5 gives
            ''' "MIL DOSCIENTOS CINCUENTA PESOS 50/100 M.N.".</summary>
            Public Shared Function NumeroALetra(amount As Double) As String
                Dim value = Math.Round(Math.Abs(amount), 2)
                Dim whole = CLng(Math.Floor(value))
                Dim cents = CInt(Math.Round((value - whole) * 100))
                If cents = 100 Then whole += 1 : cents = 0
                Dim text = If(whole = 0, "CERO", Words(whole))
                Return String.Format("{0} {1} {2:00}/100 M.N.", text, If(whole = 1, "PESO", If(whole >= 1000000 AndAlso whole Mod 1000000 = 0, "DE PESOS", "PESOS")), cents)
            End Function

            Private Shared Function Words(n As Long) As String
                If n >= 1000000 Then
                    Dim m = n \ 1000000, rest = n Mod 1000000
                    Return (If(m = 1, "UN MILLON", Words(m) & " MILLONES") & If(rest > 0, " " & Words(rest), "")).Trim()
                End If
                If n >= 1000 Then
                    Dim t = n \ 1000, rest = n Mod 1000
                    Return (If(t = 1, "MIL", Words(t) & " MIL") & If(rest > 0, " " & Words(rest), "")).Trim()
                End If
                If n = 100 Then Return "CIEN"
                If n > 100 Then Return (Centenas(CInt(n \ 100)) & " " & Words(n Mod 100)).Trim()
                If n < 30 Then Return Unidades(CInt(n))
                Return Decenas(CInt(n \ 10)) & If(n Mod 10 > 0, " Y " & Unidades(CInt(n Mod 10)), "")
            End Function
        End Class
    End Module
End Namespace
