' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_ConfigCorp: the corporate (DbMinetra) database
' settings, kept in the XML file <app folder>\<Name>.sys (format in this project's README.md).
Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_ConfigCorp
        Public Property ConfigName As String
        Public Property DbMinetraServer As String = ""
        Public Property DbMinetraUser As String = ""
        Public Property DbMinetraPassword As String = ""
        Public Property DbMinetraDataBase As String = ""

        Public Sub New(Name As String)
            ConfigName = Name
        End Sub

        Public ReadOnly Property FullFileName As String
            Get
                Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigName & ".sys")
            End Get
        End Property

        Public ReadOnly Property DbMinetraConnectionString As String
            Get
                Return DataAccess.SqlHelper.BuildSQLConnectionString(DbMinetraServer, DbMinetraUser, DbMinetraPassword, DbMinetraDataBase)
            End Get
        End Property

        ''' <summary>Reads the file when it exists (table Config, columns named as the properties).</summary>
        Public Sub Read()
            If Not IO.File.Exists(FullFileName) Then Return
            Dim ds As New DataSet()
            ds.ReadXml(FullFileName)
            If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Return
            Dim r = ds.Tables(0).Rows(0)
            Dim v = Function(k As String) If(r.Table.Columns.Contains(k) AndAlso r(k) IsNot DBNull.Value, CStr(r(k)), "")
            DbMinetraServer = v("DbMinetraServer") : DbMinetraUser = v("DbMinetraUser")
            DbMinetraPassword = v("DbMinetraPassword") : DbMinetraDataBase = v("DbMinetraDataBase")
        End Sub
    End Class
End Namespace
