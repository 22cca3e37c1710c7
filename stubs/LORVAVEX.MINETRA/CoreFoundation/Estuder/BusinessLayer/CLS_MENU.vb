' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MENU: the program menu
' (folders and options that start a program), kept in table MENU of the Estuder database.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
    Public Class CLS_MENU
        Public Property ConnectionString As String = ""

        Friend Function Cs() As String
            If ConnectionString <> "" Then Return ConnectionString
            Dim c = LORVAVEX.PROCNASA.GLOBAL.CONFIG
            Return If(c Is Nothing, "", c.EstuderConnectionString)
        End Function

        Friend Sub Ensure()
            If Not TableExists("MENU", Cs()) Then
                Exec("create table MENU (ID int not null primary key, PARENT_ID int, OPTION_NAME nvarchar(200), DESCRIPCION nvarchar(400), ITEM_TYPE nvarchar(20), PROGRAM nvarchar(400), PARAMETERS nvarchar(400), ICON varbinary(max) null, URL nvarchar(400), PROGRAM_CODE nvarchar(200), EXTRA nvarchar(400), ORDEN int)", Cs())
            End If
        End Sub

        ''' <summary>The menu rows matching the filter's ProgramCode, OptionName and ParentId (when given).</summary>
        Public Function FindBy(filter As CLS_MenuInfo) As List(Of CLS_MenuInfo)
            Ensure()
            Dim t = Table("select * from MENU where (@p0 = '' or PROGRAM_CODE = @p0) and (@p1 = '' or OPTION_NAME = @p1) and (@p2 = 0 or PARENT_ID = @p2) order by ORDEN, ID", Cs(),
                          If(filter.ProgramCode, ""), If(filter.OptionName, ""), filter.ParentId)
            Return t.Rows.Cast(Of DataRow)().Select(Function(r) New CLS_MenuInfo With {.Id = CInt(r("ID")), .ParentId = CInt(r("PARENT_ID")), .OptionName = CStr(r("OPTION_NAME")),
                .Descripcion = Convert.ToString(r("DESCRIPCION")), .ItemType = Convert.ToString(r("ITEM_TYPE")), .ProgramCode = Convert.ToString(r("PROGRAM_CODE")),
                .MenuOptionId = CInt(r("ID")), .Order = Convert.ToString(r("ORDEN"))}).ToList()
        End Function

        ''' <summary>The id of the menu folder under parentId with this name, created when missing.</summary>
        Public Function CreateMenuItem(parentId As Integer, name As String, Optional description As String = "", Optional assemblyName As String = "") As Integer
            Return CreateMenuOption(parentId, name, description, "MENU", "", "", Nothing, "", assemblyName, "")
        End Function

        ''' <summary>The id of the option under parentId with this name (created when missing, updated otherwise).</summary>
        Public Function CreateMenuOption(parentId As Integer, name As String, Optional description As String = "", Optional itemType As String = "", Optional program As String = "",
                                         Optional parameters As String = "", Optional icon As Byte() = Nothing, Optional url As String = "", Optional assemblyName As String = "", Optional extra As String = "") As Integer
            Ensure()
            Dim found = Scalar("select max(ID) from MENU where PARENT_ID = @p0 and OPTION_NAME = @p1", Cs(), parentId, name)
            If found IsNot Nothing AndAlso Not IsDBNull(found) Then
                Exec("update MENU set DESCRIPCION = @p0, ITEM_TYPE = @p1, PROGRAM = @p2, PARAMETERS = @p3, URL = @p4, PROGRAM_CODE = @p5, EXTRA = @p6 where ID = @p7", Cs(),
                     description, itemType, program, parameters, url, assemblyName, extra, found)
                Return CInt(found)
            End If
            Dim id = NextId("MENU", "ID", Cs())
            Exec("insert into MENU (ID, PARENT_ID, OPTION_NAME, DESCRIPCION, ITEM_TYPE, PROGRAM, PARAMETERS, ICON, URL, PROGRAM_CODE, EXTRA, ORDEN) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p0)", Cs(),
                 id, parentId, name, description, itemType, program, parameters, If(icon, CObj(DBNull.Value)), url, assemblyName, extra)
            Return id
        End Function

        ''' <summary>The option that opens the book, subset, integrator or report of this id (its program is the id).</summary>
        Public Function CreateMenuOption(parentId As Integer, name As String, description As String, itemType As String, id As Integer, icon As Byte(),
                                         url As String, assemblyName As String, extra As String) As Integer
            Return CreateMenuOption(parentId, name, description, itemType, CStr(id), "", icon, url, assemblyName, extra)
        End Function

        ''' <summary>Removes the add-on's folders and options from the menu.</summary>
        Public Sub DeleteSatelliteMenu(programCode As String)
            Ensure()
            Exec("delete from MENU where PROGRAM_CODE = @p0", Cs(), programCode)
        End Sub

        ''' <summary>The id of the menu option with this id; 0 when the menu no longer holds it.</summary>
        Public Function GetIdNIVMEN00(optionId As Integer) As Integer
            Ensure()
            Dim found = Scalar("select ID from MENU where ID = @p0", Cs(), optionId)
            Return If(found Is Nothing OrElse IsDBNull(found), 0, CInt(found))
        End Function

        ''' <summary>The folder or option described by the menu row (parent, text, description, program code) and what it runs (kind,
        ''' program, parameters); created when missing. Returns its id.</summary>
        Public Function CreateMenuItem(menuConfig As CLS_MenuInfo, optionConfig As CLS_MenuOptionInfo) As Integer
            If optionConfig Is Nothing Then Return CreateMenuItem(menuConfig.ParentId, menuConfig.OptionName, menuConfig.Descripcion, menuConfig.ProgramCode)
            Return CreateMenuOption(menuConfig.ParentId, menuConfig.OptionName, menuConfig.Descripcion, If(optionConfig.ItemType, ""), If(optionConfig.FileFullPath, ""),
                                    If(optionConfig.Parameters, ""), Nothing, "", menuConfig.ProgramCode, "")
        End Function
    End Class
End Namespace
