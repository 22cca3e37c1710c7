' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_OptionType: the kinds of menu
' option (what an option runs: EXE, WEB, BOOK, SUBSET, INTEGRADOR, REPORTE, OLAPCUBE, MENU), kept in table OPTION_TYPE.
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
    Public Class CLS_OptionType
        Private Shared ReadOnly Kinds As String() = {"MENU", "EXE", "WEB", "BOOK", "SUBSET", "INTEGRADOR", "REPORTE", "OLAPCUBE"}
        Private ReadOnly Menu As New CLS_MENU
        Public Property ConnectionString As String
            Get
                Return Menu.ConnectionString
            End Get
            Set(value As String)
                Menu.ConnectionString = value
            End Set
        End Property

        Private Sub Ensure()
            If TableExists("OPTION_TYPE", Menu.Cs()) Then Return
            Exec("create table OPTION_TYPE (ID int not null primary key, CODE nvarchar(50))", Menu.Cs())
            For i = 0 To Kinds.Length - 1
                Exec("insert into OPTION_TYPE (ID, CODE) values (@p0, @p1)", Menu.Cs(), i + 1, Kinds(i))
            Next
        End Sub

        ''' <summary>The id of the option kind of this code, 0 when there is none.</summary>
        Public Function GetId(code As String) As Integer
            Ensure()
            Dim id = Scalar("select ID from OPTION_TYPE where CODE = @p0", Menu.Cs(), code)
            Return If(id Is Nothing OrElse IsDBNull(id), 0, CInt(id))
        End Function
    End Class
End Namespace
