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
        Public Function ayudaF4x_(Table As DataTable, Filter As String, Title As String, Field1 As String, Caption1 As String, Field2 As String, Caption2 As String,
                                  Field3 As String, Caption3 As String, Field4 As String, Caption4 As String) As DataRow
            Return PROCNASA.Funciones.BasicasProcnasa.ayudaF4x_(Table, Filter, Title, Field1, Caption1, Field2, Caption2, Field3, Caption3, Field4, Caption4)
        End Function
    End Module
End Namespace
