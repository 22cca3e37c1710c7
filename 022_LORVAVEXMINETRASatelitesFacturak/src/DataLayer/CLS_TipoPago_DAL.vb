' Keeps the list of payment types in the Retencion_TipoPago book. It inserts new types, reads all
' stored rows into CLS_TipoPago_Info objects, and seeds two default types when they are absent.
' Reads go through a plain SQL select on the book name, and writes go through
' Functions.InsertinBook.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Namespace DataLayer

    Public Class CLS_TipoPago_DAL
        Public Const BookName As String = "Retencion_TipoPago"

        Public Property ConnectionString As String

        Sub New()
            Me.ConnectionString = If([GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, "")
        End Sub


        ''' <summary>
        ''' Stores only the TipoPago text; the result is the value returned by InsertinBook.
        ''' </summary>
        Public Function Insert(TipoInfo As CLS_TipoPago_Info) As Integer
            Try
                Dim Fields As New List(Of CLS_FieldValues)
                Fields.Add(New CLS_FieldValues("TipoPago", TipoInfo.TipoDePago, ModEnums.FieldType.eTexto))
                Return Functions.InsertinBook(BookName, Fields, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Declared without a return type, so it returns Object holding the DataTable. The query
        ''' uses the book name itself as the table name rather than a header table name from
        ''' CLS_MAESTRA, and keeps only rows with num_doc above 0.
        ''' </summary>
        Public Function getTiposPAgoTable()
            Try
                Dim query As String
                Dim MaestraDAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                query = String.Format("select * from {0} where (num_doc>0)",
                                      BookName)

                Return SqlHelper.ExecuteDatatable(query, Me.ConnectionString)

            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' A NULL TipoPago leaves TipoDePago at its default value instead of failing.
        ''' </summary>
        Public Function GetTipoPAgo(Row As DataRow) As CLS_TipoPago_Info
            Try
                Dim Retencion As New CLS_TipoPago_Info
                With Retencion
                    If Not IsDBNull(Row("TipoPago")) Then .TipoDePago = CType(Row("TipoPago"), String)
                End With
                Return Retencion
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns an empty list, never Nothing, when the query gives no table or no rows.
        ''' </summary>
        Public Function getTiposPAgo() As List(Of CLS_TipoPago_Info)
            Try
                Dim List As New List(Of CLS_TipoPago_Info)
                Dim Retencion As CLS_TipoPago_Info
                Dim Table As DataTable = getTiposPAgoTable()
                If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
                    For Each row As DataRow In Table.Rows
                        Retencion = GetTipoPAgo(row)
                        List.Add(Retencion)
                    Next
                End If
                Return List

            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Seeds "Pago definitivo" and "Pago provisional", inserting each one only when FindBy
        ''' finds no match in the list read once at the start. The work is done through a new
        ''' instance, so it uses the global connection string rather than this object's
        ''' ConnectionString.
        ''' </summary>
        Public Sub verifyDefaultRegisters()
            Try
                Dim TipoPagoDal As New CLS_TipoPago_DAL
                Dim AllTypes As List(Of CLS_TipoPago_Info) = TipoPagoDal.getTiposPAgo()
                Dim newType As CLS_TipoPago_Info = New CLS_TipoPago_Info()

                newType.TipoDePago = "Pago definitivo"
                Dim Founded As CLS_TipoPago_Info = AllTypes.Find(AddressOf newType.FindBy)
                If Founded Is Nothing Then
                    TipoPagoDal.Insert(newType)
                End If

                ' A fresh object is used so the second search and insert do not reuse the first
                ' entry.
                newType = New CLS_TipoPago_Info()
                newType.TipoDePago = "Pago provisional"
                Founded = AllTypes.Find(AddressOf newType.FindBy)
                If Founded Is Nothing Then
                    TipoPagoDal.Insert(newType)
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Sub
    End Class
End Namespace
