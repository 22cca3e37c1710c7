' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration: the
' main window's ribbon (pages, groups and buttons pointing at menu options), kept in table RIBBON of the Estuder database.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
    Public Class CLS_RibbonConfiguration
        Private ReadOnly Menu As New CLS_MENU

        Private Sub Ensure()
            Menu.Ensure()
            If Not TableExists("RIBBON", Menu.Cs()) Then
                Exec("create table RIBBON (ID int not null primary key, PARENT_ID int, ITEM_TYPE int, DESCRIPCION nvarchar(200), MENU_OPTION_ID int, ORDEN int, PROGRAM_CODE nvarchar(200))", Menu.Cs())
            End If
        End Sub

        ''' <summary>The ribbon's items under the names the parts read (Id, ParentId, Description, ProgramCode, ...).</summary>
        Public Function GetSimpleTable() As DataTable
            Ensure()
            Return Table("select ID as Id, PARENT_ID as ParentId, ITEM_TYPE as ItemType, DESCRIPCION as Description, MENU_OPTION_ID as MenuOptionId, ORDEN as Orden, PROGRAM_CODE as ProgramCode from RIBBON order by ORDEN, ID", Menu.Cs())
        End Function

        ''' <summary>The menu options a ribbon button can point at: id, option (Opcion) and program code.</summary>
        Public Function GetOptionMenu() As DataTable
            Ensure()
            Return Table("select ID, OPTION_NAME as Opcion, PROGRAM_CODE as ProgramCode from MENU where ITEM_TYPE <> 'MENU'", Menu.Cs())
        End Function

        Private Function Insert(parentId As Integer, type As CLS_RibbonConfigurationInfo.eItemTypes, description As String, menuOptionId As Integer, order As Integer, programCode As String) As Integer
            Ensure()
            Dim found = Scalar("select max(ID) from RIBBON where PARENT_ID = @p0 and DESCRIPCION = @p1 and ITEM_TYPE = @p2", Menu.Cs(), parentId, description, CInt(type))
            If found IsNot Nothing AndAlso Not IsDBNull(found) Then Return CInt(found)
            Dim id = NextId("RIBBON", "ID", Menu.Cs())
            Exec("insert into RIBBON (ID, PARENT_ID, ITEM_TYPE, DESCRIPCION, MENU_OPTION_ID, ORDEN, PROGRAM_CODE) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", Menu.Cs(),
                 id, parentId, CInt(type), description, menuOptionId, order, programCode)
            Return id
        End Function

        Public Function InsertParent(info As CLS_RibbonConfigurationInfo) As Integer
            Return Insert(info.ParentId, info.ItemType, info.Descripcion, info.MenuOptionId, Val(info.Order), info.ProgramCode)
        End Function

        Public Function InsertChild(info As CLS_RibbonConfigurationInfo) As Integer
            Return Insert(info.ParentId, CLS_RibbonConfigurationInfo.eItemTypes.Child, info.Descripcion, info.MenuOptionId, Val(info.Order), info.ProgramCode)
        End Function

        Public Function RibbonAddPage(name As String, assemblyName As String) As Integer
            Return Insert(0, CLS_RibbonConfigurationInfo.eItemTypes.Category, name, 0, 0, assemblyName)
        End Function

        Public Function RibbonAddGroup(pageId As Integer, order As Integer, name As String, assemblyName As String) As Integer
            Return Insert(pageId, CLS_RibbonConfigurationInfo.eItemTypes.Grp, name, 0, order, assemblyName)
        End Function

        ''' <summary>Adds a button to the group for each named menu option of the assembly.</summary>
        Public Sub RibbonAddItems(groupId As Integer, optionNames As List(Of String), assemblyName As String)
            Dim i = 0
            For Each name In optionNames
                i += 1
                Dim opt = Menu.FindBy(New CLS_MenuInfo With {.ProgramCode = assemblyName, .OptionName = name}).FirstOrDefault()
                If opt IsNot Nothing Then Insert(groupId, CLS_RibbonConfigurationInfo.eItemTypes.Child, name, opt.Id, i, assemblyName)
            Next
        End Sub

        ''' <summary>Marks the page's groups and buttons as the assembly's.</summary>
        Public Sub RibbonFixGroupProgramCode(pageId As Integer, assemblyName As String)
            Ensure()
            Exec("update RIBBON set PROGRAM_CODE = @p0 where PARENT_ID = @p1 or PARENT_ID in (select ID from RIBBON where PARENT_ID = @p1)", Menu.Cs(), assemblyName, pageId)
        End Sub
    End Class
End Namespace
