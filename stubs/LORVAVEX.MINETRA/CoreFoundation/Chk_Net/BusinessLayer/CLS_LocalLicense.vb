' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LocalLicense:
' the licence kept in the DbMinetra database (CONFIG_CORP), table dbLICENCIA.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    Public Class CLS_LocalLicense
        Public Sub SaveDbMinetraLocal(license As CLS_LicenseInfo)
            Using cn As New System.Data.SqlClient.SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString), cmd = cn.CreateCommand()
                cn.Open()
                cmd.CommandText = "if object_id('dbLICENCIA') is null create table dbLICENCIA (LICENSE_ID int, CLIENT_ID int, SERIAL_KEY nvarchar(100), MAX_PROJECTS int, MAX_USERS int, EXPIRATION datetime);" &
                    "delete from dbLICENCIA; insert into dbLICENCIA values (@p0, @p1, @p2, @p3, @p4, @p5)"
                For Each v In {license.Id, license.ClientId, CObj(license.SerialKey), license.MaximumProjects, license.MaximumUsers, CObj(license.ExpirationDate)}
                    cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, v)
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>The installed licence (LicenseId 0 when none is installed) and the current project's code.</summary>
        Public Function GetEntityObject() As CLS_LocalLicenseInfo
            Dim info As New CLS_LocalLicenseInfo With {.ProjectId = If(LORVAVEX.PROCNASA.GLOBAL.CONFIG Is Nothing, "", LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)}
            Using cn As New System.Data.SqlClient.SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString), cmd = cn.CreateCommand()
                cn.Open()
                cmd.CommandText = "if object_id('dbLICENCIA') is not null select top 1 LICENSE_ID from dbLICENCIA"
                Dim v = cmd.ExecuteScalar()
                If v IsNot Nothing AndAlso Not IsDBNull(v) Then info.LicenseId = CInt(v)
            End Using
            Return info
        End Function
    End Class
End Namespace
