''' <summary>
''' Holds program-wide constants and the folder paths the program builds under the user's roaming
''' application data folder plus the product name. Most subfolder paths end with a backslash so that
''' a file name can be appended directly; SpecialSkinFolder does not, and appends "Skin" to
''' SkinFolder. The paths are module-level variables, not constants, initialized in declaration
''' order, which matters because each is built from one declared above it. If one is reassigned
''' later, the paths already derived from it keep their original value.
''' </summary>
Public Module modConsts

    '**********************************************************************************************************
    '******************************************Consts**********************************************************
    '**********************************************************************************************************

    Public Const MAX_CONTROLLERS As Byte = 63
    Public Const NULL_STRING As String = ""
    Public Const MAX_SECONDERY3_CONTROLLERS As Byte = 4
    '----------------------------------------------------------------------------
    'Some things in env.
    '----------------------------------------------------------------------------
    'env folders

    Public ApplicationDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & My.Application.Info.ProductName & "\"
    ''' <summary>
    ''' ApplicationDataFolder already ends with a backslash, so no separator is added between it and
    ''' the subfolder name.
    ''' </summary>
    Public LanguageFolder As String = ApplicationDataFolder & "LanguageFiles\"
    Public SettingFolder As String = ApplicationDataFolder & "Setting\"
    Public DBFolder As String = ApplicationDataFolder & "DB\"
    Public HistoryFolder As String = ApplicationDataFolder & "History\"
    Public LogsFolder As String = ApplicationDataFolder & "Logs\"
    Public OfflineFolder As String = ApplicationDataFolder & "Offline\"
    Public SkinFolder As String = ApplicationDataFolder & "Skins\"
    Public VisionFolder As String = ApplicationDataFolder & "Vision\"
    ''' <summary>
    ''' Places of the right and left curtains in the AC2000 vision's curtains (right, left, front, rear).
    ''' </summary>
    Public Const POS_RIGHT_F As Short = 0
    Public Const POS_LEFT_F As Short = 1
    ''' <summary>
    ''' These paths come after the curtain constants in the file but still derive from
    ''' ApplicationDataFolder, declared above, so initialization order holds.
    ''' </summary>
    Public ManualsFolder As String = ApplicationDataFolder & "Manuals\"
    Public UpdateFolder As String = ApplicationDataFolder & "Update\"


    '----------------------------------------------------------------------------
    'Controllers and Nodes related consts
    '----------------------------------------------------------------------------
    Public SpecialSkinFolder As String = SkinFolder & "Skin"
    Public Const COMM_ALARM As Short = 5
    Public Const TOTAL_MENUS As Short = 24

    Public Const NUM_OF_LAYERS As Short = 4
    Public Const NUM_OF_CONNECTIONS_TYPE As Short = 6

End Module
