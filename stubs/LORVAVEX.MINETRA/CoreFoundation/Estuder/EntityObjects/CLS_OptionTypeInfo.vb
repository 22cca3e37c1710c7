' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo: the kinds of
' menu/button options (what an option runs) and of option groups.
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
    Public Class CLS_OptionTypeInfo
        Public Enum eMinetraElement
            NONE
            OptionType
            Button
            Boton = Button
            Executable
            Programa = Executable
            Report
            Reporte = Report
            MinetraForm
            DataControl
            SetVariable
            Nomina
            eNA = NONE
            nada = NONE
        End Enum
        Public Enum eOptionType
            Maestros
            Disenador
        End Enum
    End Class
End Namespace
