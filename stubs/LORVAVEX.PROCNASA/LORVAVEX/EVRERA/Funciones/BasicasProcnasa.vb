' Stand-in for the maker's LORVAVEX.EVRERA.Funciones (module BasicasProcnasa): the PROCNASA helpers under the EVRERA name.
Namespace LORVAVEX.EVRERA.Funciones
    Public Module BasicasProcnasa
        Public Function sqlEscape(Value As String) As String
            Return PROCNASA.Funciones.BasicasProcnasa.sqlEscape(Value)
        End Function
        Public Function mod_path_(Path As String) As String
            Return PROCNASA.Funciones.BasicasProcnasa.mod_path_(Path)
        End Function
        Public Function RemoveSpecialCharacters(Value As String) As String
            Return PROCNASA.Funciones.BasicasProcnasa.RemoveSpecialCharacters(Value)
        End Function
        Public Function Codifica_(Value As String) As String
            Return PROCNASA.Funciones.BasicasProcnasa.Codifica_(Value)
        End Function
        Public Function Decodifica_(Value As String) As String
            Return PROCNASA.Funciones.BasicasProcnasa.Decodifica_(Value)
        End Function
        Public Function ayudaF4x_(Table As DataTable, Optional Filter As String = "", Optional Title As String = "", Optional Field1 As String = "", Optional Caption1 As String = "",
                                  Optional Field2 As String = "", Optional Caption2 As String = "", Optional Field3 As String = "", Optional Caption3 As String = "",
                                  Optional Field4 As String = "", Optional Caption4 As String = "") As DataRow
            Return PROCNASA.Funciones.BasicasProcnasa.ayudaF4x_(Table, Filter, Title, Field1, Caption1, Field2, Caption2, Field3, Caption3, Field4, Caption4)
        End Function
    End Module
End Namespace
