' Reads header rows of invoicing operations from the header table tied to a book, to get their
' receivables policy folios, UUID and payment fields. Each method first asks CLS_MAESTRA for the
' header table name of a book id, using this object's ConnectionString. It then builds a SELECT
' against that table through SqlHelper.ExecuteDatatable and maps only the first matching row. Rows
' whose num_doc is not greater than zero are always excluded. The single-book methods throw when
' the book has no header table, while GetUUIDByNoControl skips such books.
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.ExceptionsLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataInfoLayer
Imports System.ServiceModel

Imports System.Data.Sql
Imports System.Data.SqlClient


Imports LORVAVEX.CFD.v4.Common
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataInfoLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' recupera la informacion de un INGRESO
    ''' por medio del UUID
    ''' </summary>
    Public Function GetOperacionPolizaCXCByUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal UUID As String) As CLS_OperacionInfo
        Try
            Dim OperacionInfo As CLS_OperacionInfo = Nothing
            'obtemos la informacion de la serie
            'la cual contiene el codigo del libro
            'y con ella podemos averigurar 
            'cual es la tabla de encabezado
            Dim ObjMaestraDAO = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ' The series only supplies the book id. The actual header table name comes from
            ' CLS_MAESTRA and differs per book, so it cannot be fixed in the SQL text.
            Dim HeaderTableName = ObjMaestraDAO.GetHeaderTableName(SerieInfo.BookId)
            'verificamos que la tabla de encabezado
            'sea una cadena no vacia
            If Not String.IsNullOrEmpty(HeaderTableName) Then

                ' The table name is put into the SQL as returned, while the UUID has its single
                ' quotes doubled, so O'Brien becomes O''Brien. A Nothing UUID becomes an empty
                ' string, which can only match rows whose UUID is empty.
                Dim DatosOrden As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and (UUID='{1}') ", HeaderTableName, If(UUID, String.Empty).Replace("'", "''")), Me.ConnectionString)
                If DatosOrden IsNot Nothing Then
                    ' When no row matches, OperacionInfo stays Nothing and that is what the caller
                    ' receives. It is not an exception.
                    If DatosOrden.Rows.Count > 0 Then
                        ' If several rows share the UUID, only the first row returned by the query
                        ' is mapped.
                        With DatosOrden.Rows(0)
                            OperacionInfo = New CLS_OperacionInfo
                            OperacionInfo.Id = CInt(.Item("num_doc"))
                            OperacionInfo.BookId = CInt(.Item("cve_bloq"))

                            ' A NULL policy folio becomes an empty string rather than Nothing, so
                            ' callers can test these fields with String.IsNullOrEmpty.
                            OperacionInfo.cxcFolioPoliza = IIf(IsDBNull(.Item("cxcFolioPoliza")), "", .Item("cxcFolioPoliza").ToString)
                            OperacionInfo.cxcFolioPolizaCanc = IIf(IsDBNull(.Item("cxcFolioPolizaCanc")), "", .Item("cxcFolioPolizaCanc").ToString)

                            ' A NULL payment form or method becomes "." rather than an empty
                            ' string. Only the UUID lookup fills these two fields; the folio
                            ' number lookup leaves them unset.
                            OperacionInfo.FormaPago = IIf(Not IsDBNull(.Item("FormaDePago")), .Item("FormaDePago").ToString(), ".")
                            OperacionInfo.MetodoPago = IIf(Not IsDBNull(.Item("MetodoDePago")), .Item("MetodoDePago").ToString(), ".")

                        End With
                    End If
                End If
                Return OperacionInfo
            Else
                ' This is raised when CLS_MAESTRA returns Nothing or an empty name for the series
                ' book, and the message includes that book id.
                Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up an operation by folio number in the given series' header table and maps only the
    ''' id, book id and the two policy folios. When no row is found there, it retries the same folio
    ''' in the header table of the series named "PAG".
    ''' </summary>
    Public Function GetOperacionPolizaCXCByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As CLS_OperacionInfo
        Try
            Dim OperacionInfo As CLS_OperacionInfo = Nothing
            'obtemos la informacion de la serie
            'la cual contiene el codigo del libro
            'y con ella podemos averigurar 
            'cual es la tabla de encabezado
            Dim ObjMaestraDAO = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim HeaderTableName = ObjMaestraDAO.GetHeaderTableName(SerieInfo.BookId)
            'verificamos que la tabla de encabezado
            'sea una cadena no vacia
            If Not String.IsNullOrEmpty(HeaderTableName) Then

                Dim DatosOrden As DataTable = Nothing
                ' Quotes in the folio are doubled just as in the UUID lookup, and a Nothing folio
                ' is searched as an empty string.
                DatosOrden = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and (FolioNumber='{1}') ", HeaderTableName, If(FolioNumber, String.Empty).Replace("'", "''")), Me.ConnectionString)
                If DatosOrden IsNot Nothing Then
                    If DatosOrden.Rows.Count > 0 Then
                        With DatosOrden.Rows(0)
                            OperacionInfo = New CLS_OperacionInfo
                            OperacionInfo.Id = CInt(.Item("num_doc"))
                            OperacionInfo.BookId = CInt(.Item("cve_bloq"))

                            OperacionInfo.cxcFolioPoliza = IIf(IsDBNull(.Item("cxcFolioPoliza")), "", .Item("cxcFolioPoliza").ToString)
                            OperacionInfo.cxcFolioPolizaCanc = IIf(IsDBNull(.Item("cxcFolioPolizaCanc")), "", .Item("cxcFolioPolizaCanc").ToString)

                        End With
                    Else
                        ' The fallback runs only when the first query returns a table with zero
                        ' rows. If the result is Nothing, the method returns Nothing without
                        ' trying "PAG".
                        Dim SerieBal As New CLS_SerieBAL
                        ' SerieInfo is replaced here, so from this point on the original series is
                        ' no longer referenced inside the method.
                        SerieInfo = SerieBal.GetSeriesBySerie("PAG")
                        ' The same CLS_MAESTRA instance is reused, so the "PAG" header table is
                        ' resolved against the same connection string.
                        HeaderTableName = ObjMaestraDAO.GetHeaderTableName(SerieInfo.BookId)
                        DatosOrden = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and (FolioNumber='{1}') ", HeaderTableName, If(FolioNumber, String.Empty).Replace("'", "''")), Me.ConnectionString)
                        If DatosOrden IsNot Nothing Then
                            If DatosOrden.Rows.Count > 0 Then
                                With DatosOrden.Rows(0)
                                    OperacionInfo = New CLS_OperacionInfo
                                    ' The mapping repeats the first branch, so a folio found in
                                    ' the "PAG" table yields the same shape of result, with BookId
                                    ' taken from that row.
                                    OperacionInfo.Id = CInt(.Item("num_doc"))
                                    OperacionInfo.BookId = CInt(.Item("cve_bloq"))

                                    OperacionInfo.cxcFolioPoliza = IIf(IsDBNull(.Item("cxcFolioPoliza")), "", .Item("cxcFolioPoliza").ToString)
                                    OperacionInfo.cxcFolioPolizaCanc = IIf(IsDBNull(.Item("cxcFolioPolizaCanc")), "", .Item("cxcFolioPolizaCanc").ToString)

                                End With
                            End If
                        End If

                    End If
                End If
                ' Returns Nothing when neither the series table nor the "PAG" table has a matching
                ' row.
                Return OperacionInfo
            Else
                Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Obtiene la numero de poliza de cxc de la operacion por su folio
    ''' </summary>
    Public Function getOperacionByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As String
        Try
            ' Unlike the Info-returning lookups, a missing row or a NULL cxcFolioPoliza both leave
            ' this as Nothing rather than an empty string. Callers cannot tell those two cases
            ' apart.
            Dim pol_cxc As String = Nothing
            Dim ObjMaestraDAO = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim HeaderTableName = ObjMaestraDAO.GetHeaderTableName(SerieInfo.BookId)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim DatosOrden As DataTable = Nothing
                ' There is no "PAG" fallback here, so only the given series' header table is
                ' searched.
                DatosOrden = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and (FolioNumber='{1}') ", HeaderTableName, If(FolioNumber, String.Empty).Replace("'", "''")), Me.ConnectionString)
                If DatosOrden IsNot Nothing Then
                    If DatosOrden.Rows.Count > 0 Then
                        With DatosOrden.Rows(0)
                            If Not IsDBNull(.Item("cxcFolioPoliza")) Then
                                pol_cxc = .Item("cxcFolioPoliza").ToString
                            End If
                        End With
                    End If
                End If
                Return pol_cxc
            Else
                Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Searches each book's header table in list order for a row with the given NoControl. It
    ''' returns the UUID of the first match found.
    ''' </summary>
    Public Function GetUUIDByNoControl(ByVal NoControl As String, ByVal BookSeries As Generic.List(Of Integer)) As Object
        Try
            Dim DocumentoDatosRuta As DataTable = Nothing
            Dim HeaderTableName As String
            Dim objMaestraDao As New CLS_MAESTRA With {.ConnectionString = ConnectionString}

            ' A Nothing BookSeries, like an empty one, skips the search and falls through to
            ' return Nothing.
            If BookSeries IsNot Nothing Then

                For Each book As Integer In BookSeries
                    ' A new header table name is resolved per book. For example, with books {3,
                    ' 7}, table 7 is queried only if table 3 has no matching row.
                    HeaderTableName = objMaestraDao.GetHeaderTableName(book)
                    ' A book without a header table is skipped silently instead of raising the
                    ' exception the other methods throw.
                    If Not String.IsNullOrEmpty(HeaderTableName) Then
                        DocumentoDatosRuta = SqlHelper.ExecuteDatatable(String.Format("SELECT * " &
                                                                                      "FROM {0} " &
                                                                                      "WHERE [NUM_DOC] > 0 AND NoControl = '{1}'", HeaderTableName, If(NoControl, String.Empty).Replace("'", "''")), ConnectionString)
                        If DocumentoDatosRuta IsNot Nothing Then
                            If DocumentoDatosRuta.Rows.Count > 0 Then
                                ' Returns at the first matching row, so later books are never
                                ' queried. A NULL UUID yields an empty string, which differs from
                                ' the Nothing returned when nothing matches.
                                Return IIf(IsDBNull(DocumentoDatosRuta.Rows(0)("UUID")), String.Empty, DocumentoDatosRuta.Rows(0)("UUID").ToString)
                            End If
                        End If
                    End If
                Next

            End If

        Catch ex As Exception
            Throw ex
        End Try

        ' Reached when BookSeries is Nothing or empty, or when no book's table contains the
        ' NoControl.
        Return Nothing

    End Function

End Class
