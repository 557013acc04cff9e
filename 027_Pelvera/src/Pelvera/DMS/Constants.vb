' Constants of the task upgrader (Pelvera.Dockit.UIManagement.TaskUpgrader); the first commit leaves the module out.
' File and folder names follow the names that the current model uses; the other members are string-table
' entries and, per BUILD.md, hold their own name (placeholder).
Namespace Pelvera.DMS
    Public Module Constants
        ' character-mapping profiles file in the config folder (CharacterMapping.Save)
        Public Const CHARACTER_MAPPING_FILENAME As String = "NamingRules.XML"
        ' path separator joined between folder and file names
        Public Const CHR_BACKSLASH As String = "\"
        ' task settings file inside a task folder (TaskBase.TaskSettingsFile)
        Public Const TASKSETTINGS_XML_FILE As String = "\Details.XML"
        ' config folder under a data root (TaskManager.ConfigFolderPath), holding the mapping templates
        Public Const TEMPLATES As String = "\Config"
        Public Const COL_FOLDERSELECTION As String = "COL_FOLDERSELECTION"
        ' the task type and the rule group name that ImportConditionDialog compares with
        Public Const NODEFILTERTASK As String = "NODEFILTERTASK"
        Public Const FILEPROPERTIESGROUP As String = "FILEPROPERTIESGROUP"
        Public Const COL_IMPORT_FILTER As String = "COL_IMPORT_FILTER"
        Public Const COL_IMPORT_ONLY As String = "COL_IMPORT_ONLY"
        Public Const COL_MAPPINGCOLUMN_NOT_MAPPED As String = "COL_MAPPINGCOLUMN_NOT_MAPPED"
        Public Const COL_PROPERTY As String = "COL_PROPERTY"
        Public Const COL_SELECTED As String = "COL_SELECTED"
        Public Const DMS_ACTIVITY_ERRORS_STATUS_FAILURE As String = "DMS_ACTIVITY_ERRORS_STATUS_FAILURE"
        Public Const DMS_ACTIVITY_ERRORS_STATUS_MESSAGE As String = "DMS_ACTIVITY_ERRORS_STATUS_MESSAGE"
        Public Const DMS_ACTIVITY_ERRORS_STATUS_SUCCESS As String = "DMS_ACTIVITY_ERRORS_STATUS_SUCCESS"
        Public Const FILE_PROPERTY As String = "FILE_PROPERTY"
        Public Const ITEM_CREATE_ROOTFOLDER As String = "ITEM_CREATE_ROOTFOLDER"
        Public Const ITEM_DO_NOT_CREATE_ROOTFOLDER As String = "ITEM_DO_NOT_CREATE_ROOTFOLDER"
        Public Const ITEM_IMPORT_ALL_FILES_AND_FOLDERS As String = "ITEM_IMPORT_ALL_FILES_AND_FOLDERS"
        Public Const ITEM_IMPORT_DEFAULT As String = "ITEM_IMPORT_DEFAULT"
        Public Const ITEM_IMPORT_DO_NOT_IMPORT_ANY_CONTENT As String = "ITEM_IMPORT_DO_NOT_IMPORT_ANY_CONTENT"
        Public Const ITEM_IMPORT_FILES_IN_FOLDER_ONLY As String = "ITEM_IMPORT_FILES_IN_FOLDER_ONLY"
        Public Const ITEM_IMPORT_FOLDERS_WITH_FILES_ONLY As String = "ITEM_IMPORT_FOLDERS_WITH_FILES_ONLY"
        Public Const ITEM_IMPORT_LEVEL_FROM_ROOT As String = "ITEM_IMPORT_LEVEL_FROM_ROOT"
        Public Const ITEM_IMPORT_SOURCE_ALL_FILES As String = "ITEM_IMPORT_SOURCE_ALL_FILES"
        Public Const LOG_DMS_ACTIVITY_TASK_UPGRADER_READ_SETTINGS_EXCEPTION_MESSAGE As String = "LOG_DMS_ACTIVITY_TASK_UPGRADER_READ_SETTINGS_EXCEPTION_MESSAGE"
        Public Const LOG_DMS_ACTIVITY_TITLE As String = "LOG_DMS_ACTIVITY_TITLE"
        Public Const LOG_DMS_TASK_UPGRADER_READ_LATEST_SETTINGS_EXCEPTION_MESSAGE As String = "LOG_DMS_TASK_UPGRADER_READ_LATEST_SETTINGS_EXCEPTION_MESSAGE"
        Public Const LOG_DMS_TASK_UPGRADER_READ_OLD_SETTINGS_EXCEPTION_MESSAGE As String = "LOG_DMS_TASK_UPGRADER_READ_OLD_SETTINGS_EXCEPTION_MESSAGE"
        Public Const LOG_DMS_TASK_UPGRADER_TITLE As String = "LOG_DMS_TASK_UPGRADER_TITLE"
        Public Const SOURCE_TASK_NAME As String = "SOURCE_TASK_NAME"
        Public Const TASKTYPE_IMPORT As String = "TASKTYPE_IMPORT"
        Public Const TASKTYPE_UPDATE As String = "TASKTYPE_UPDATE"
        Public Const TASKTYPE_UPDATE_WITHOUT_TEMPLATE As String = "TASKTYPE_UPDATE_WITHOUT_TEMPLATE"
        Public Const UPGRADING_TASK_CONFIG_RULE As String = "UPGRADING_TASK_CONFIG_RULE"
        Public Const UPGRADING_TASK_CONFIG_RULE_ALREADY_UPGRADED As String = "UPGRADING_TASK_CONFIG_RULE_ALREADY_UPGRADED"
        Public Const UPGRADING_TASK_CONFIG_RULE_ISSUE As String = "UPGRADING_TASK_CONFIG_RULE_ISSUE"
    End Module
End Namespace
