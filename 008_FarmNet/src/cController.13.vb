Imports DalnoMex
Imports SolnoLio

''' <summary>
''' The controller's menu as its tables and the main window read it: the menu items of a main
''' menu, by index, in the selected language.
''' </summary>
Partial Public MustInherit Class cController

    Public Function get_NumberOfMenuItems(MenuKeyName As String) As Byte
        Return m_objControllerMenus.NumberOfMenuItems(MenuKeyName)
    End Function

    Public Function get_MenuItemKey(MenuKeyName As String, ItemIndex As Byte) As String
        Return m_objControllerMenus.MenuItemKey(MenuKeyName, ItemIndex)
    End Function

    Public Function get_MenuItemName(MenuKeyName As String, ItemIndex As Byte) As String
        Return m_objControllerMenus.MenuItemName(MenuKeyName, ItemIndex, config_set.global_set.languageIndex)
    End Function

    Public Function get_SubMenuItemLangaugeNameByKey(MenuKeyName As String, MenuItemKey As String) As String
        Return m_objControllerMenus.MenuItemName(MenuKeyName, MenuItemKey, config_set.global_set.languageIndex)
    End Function

    ''' <summary>
    ''' The main menus: key (English name) and name in the selected language.
    ''' </summary>
    Public ReadOnly Property MainMenuItems As List(Of KeyValuePair(Of String, String))
        Get
            Dim items As New List(Of KeyValuePair(Of String, String))
            For intItem As Integer = 0 To get_NumberOfMenuItems("Main Menu") - 1
                items.Add(New KeyValuePair(Of String, String)(m_objControllerMenus.MainMenuItemKey(CByte(intItem)), m_objControllerMenus.MainMenuItemName(CByte(intItem), config_set.global_set.languageIndex)))
            Next
            Return items
        End Get
    End Property

End Class
