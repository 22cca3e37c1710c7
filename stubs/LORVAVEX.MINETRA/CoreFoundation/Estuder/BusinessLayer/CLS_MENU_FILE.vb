' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE: the options of the
' program menu seen as what they run (program, parameters), the rows of table MENU that CLS_MENU keeps.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
    Public Class CLS_MENU_FILE
        Private ReadOnly Menu As New CLS_MENU

        Public Property ConnectionString As String
            Get
                Return Menu.ConnectionString
            End Get
            Set(value As String)
                Menu.ConnectionString = value
            End Set
        End Property

        ''' <summary>The options running the filter's program with its parameters (those given); like matches when exact is False.</summary>
        Public Function FindBy(filter As CLS_MenuOptionInfo, Optional exact As Boolean = True) As List(Of CLS_MenuOptionInfo)
            Menu.Ensure()
            Dim op = If(exact, "=", "like")
            Dim wrap = Function(v As String) If(exact, v, "%" & v & "%")
            Dim t = Table(String.Format("select * from MENU where (@p0 = '' or PROGRAM {0} @p1) and (@p2 = '' or PARAMETERS {0} @p3) order by ID", op), Menu.Cs(),
                          If(filter.FileFullPath, ""), wrap(If(filter.FileFullPath, "")), If(filter.Parameters, ""), wrap(If(filter.Parameters, "")))
            Return t.Rows.Cast(Of DataRow)().Select(Function(r) New CLS_MenuOptionInfo With {.Id = CInt(r("ID")), .FileFullPath = Convert.ToString(r("PROGRAM")),
                .Parameters = Convert.ToString(r("PARAMETERS")), .ShortDescription = Convert.ToString(r("OPTION_NAME")), .ItemType = Convert.ToString(r("ITEM_TYPE")),
                .LongDescription = Convert.ToString(r("DESCRIPCION"))}).ToList()
        End Function

        ''' <summary>Writes the option back (its text, description, kind, program and parameters).</summary>
        Public Sub Save(info As CLS_MenuOptionInfo)
            Menu.Ensure()
            Exec("update MENU set OPTION_NAME = @p0, DESCRIPCION = @p1, ITEM_TYPE = @p2, PROGRAM = @p3, PARAMETERS = @p4 where ID = @p5", Menu.Cs(),
                 info.ShortDescription, info.LongDescription, info.ItemType, info.FileFullPath, info.Parameters, info.Id)
        End Sub
    End Class
End Namespace
