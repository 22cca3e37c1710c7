' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL: the add-ons
' ("satélites") installed in the project, kept in the eBook database (table dbSATELITES). An add-on's expiry date comes
' only from the licence service, which refuses here; a registration made here carries none, so expiry checks fail.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    Public Class CLS_SatelliteBAL
        Public Property ConnectionString As String = ""

        Private Sub Ensure()
            If Not TableExists("dbSATELITES", ConnectionString) Then
                Exec("create table dbSATELITES (ID int not null primary key, PROGRAM_CODE nvarchar(100), VERSION nvarchar(50), SERIAL_KEY nvarchar(100), IS_ACTIVE int, CREATION_DATE datetime, EXPIRATION_DATE datetime null)", ConnectionString)
            End If
        End Sub

        Public Function GetSatellites() As List(Of CLS_SatelliteInfo)
            Ensure()
            Return Table("select * from dbSATELITES order by ID", ConnectionString).Rows.Cast(Of DataRow)().Select(AddressOf ToInfo).ToList()
        End Function

        Public Function GetSatellite(programCode As String) As CLS_SatelliteInfo
            Ensure()
            Dim t = Table("select * from dbSATELITES where PROGRAM_CODE = @p0", ConnectionString, programCode)
            Return If(t.Rows.Count = 0, Nothing, ToInfo(t.Rows(0)))
        End Function

        Private Shared Function ToInfo(r As DataRow) As CLS_SatelliteInfo
            Return New CLS_SatelliteInfo With {.Id = CInt(r("ID")), .ProgramCode = Convert.ToString(r("PROGRAM_CODE")), .Version = Convert.ToString(r("VERSION")),
                .SerialKey = Convert.ToString(r("SERIAL_KEY")), .IsActive = Not IsDBNull(r("IS_ACTIVE")) AndAlso CInt(r("IS_ACTIVE")) <> 0,
                .CreationDate = If(IsDBNull(r("CREATION_DATE")), Date.MinValue, CDate(r("CREATION_DATE"))),
                .ExpirationDate = If(IsDBNull(r("EXPIRATION_DATE")), Date.MinValue, CDate(r("EXPIRATION_DATE")))}
        End Function

        ''' <summary>Records the add-on (or its new version) as installed.</summary>
        Public Function RegisterSatellite(programCode As String, Optional version As String = "") As Boolean
            Dim s = GetSatellite(programCode)
            If s Is Nothing Then
                Exec("insert into dbSATELITES (ID, PROGRAM_CODE, VERSION, SERIAL_KEY, IS_ACTIVE, CREATION_DATE) values (@p0, @p1, @p2, '', 1, @p3)",
                     ConnectionString, NextId("dbSATELITES", "ID", ConnectionString), programCode, version, Now)
            Else
                Exec("update dbSATELITES set VERSION = @p0, IS_ACTIVE = 1 where PROGRAM_CODE = @p1", ConnectionString, version, programCode)
            End If
            Return True
        End Function

        ''' <summary>Keeps the serial key given for the add-on; the key itself grants nothing here.</summary>
        Public Function RegisterSatelliteSerialKey(programCode As String, serialKey As String) As Boolean
            If GetSatellite(programCode) Is Nothing Then RegisterSatellite(programCode)
            Return Exec("update dbSATELITES set SERIAL_KEY = @p0 where PROGRAM_CODE = @p1", ConnectionString, serialKey, programCode) > 0
        End Function

        Public Function UnregisterSatellite(programCode As String) As Boolean
            Ensure()
            Return Exec("delete from dbSATELITES where PROGRAM_CODE = @p0", ConnectionString, programCode) > 0
        End Function

        ''' <summary>Whether the add-on's licence is current. Its expiry date comes only from the licence service, whose stand-in
        ''' refuses: no add-on is current here, whatever the local table holds.</summary>
        Public Function VerifyProductExpiration(programCode As String) As Boolean
            Return False
        End Function
    End Class
End Namespace
