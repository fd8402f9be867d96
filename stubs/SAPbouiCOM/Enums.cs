// Stand-in for the SAP Business One UI API (SAPbouiCOM): its enumerations. Values that LorriNo's code or its .srf
// files write as numbers keep them (et_ALL_EVENTS 0, et_CLICK 6, mt_SHIFT 512, mt_CTRL 4096, dt_DATE 10 with
// numbers 0-7, fbs_Sizable 0, bmt_* in seconds, it_GRID 117); the others are this stand-in's own.
namespace SAPbouiCOM
{
    /// <summary>
    /// Db.Query maps each DI field type onto one of BoFieldsType's kinds, and the UI classes take
    /// their form modes, item types, event types and search keys from these enums.
    /// </summary>
    public enum BoEventTypes
    {
        et_ALL_EVENTS = 0, et_ITEM_PRESSED = 1, et_KEY_DOWN = 2, et_GOT_FOCUS = 3, et_LOST_FOCUS = 4, et_COMBO_SELECT = 5,
        et_CLICK = 6, et_DOUBLE_CLICK = 7, et_MATRIX_LINK_PRESSED = 8, et_VALIDATE = 10, et_FORM_LOAD = 16, et_FORM_UNLOAD = 17,
        et_FORM_ACTIVATE = 18, et_FORM_DEACTIVATE = 19, et_FORM_CLOSE = 20, et_FORM_RESIZE = 21, et_CHOOSE_FROM_LIST = 27,
        et_MENU_CLICK = 32, et_FORM_DATA_ADD = 33, et_FORM_DATA_UPDATE = 34, et_FORM_DATA_DELETE = 35, et_FORM_DATA_LOAD = 36,
        et_PICKER_CLICKED = 37, et_RIGHT_CLICK = 40
    }
    public enum BoAppEventTypes { aet_ShutDown = 1, aet_CompanyChanged = 2 }
    public enum BoModifiersEnum { mt_None = 0, mt_SHIFT = 512, mt_CTRL = 4096 }
    public enum BoStatusBarMessageType { smt_None = 0, smt_Warning = 1, smt_Error = 2, smt_Success = 3 }
    public enum BoMessageTime { bmt_Short = 5, bmt_Medium = 20, bmt_Long = 50 }
    public enum BoFormMode { fm_OK_MODE = 0, fm_UPDATE_MODE = 1, fm_ADD_MODE = 2, fm_EDIT_MODE = 3, fm_FIND_MODE = 4, fm_VIEW_MODE = 5 }
    public enum BoFormStateEnum { fs_Restore = 0, fs_Maximized = 1, fs_Minimized = 2 }
    public enum BoFormBorderStyle { fbs_Sizable = 0, fbs_Fixed = 1, fbs_None = 2, fbs_Floating = 3 }
    public enum BoFormTypes { ft_Sizable = 0, ft_Fixed = 1, ft_Floating = 3 }
    public enum BoFormItemTypes
    {
        it_BUTTON = 101, it_STATIC = 102, it_EDIT = 103, it_COMBO_BOX = 104, it_CHECK_BOX = 105, it_GRID = 117,
        it_EXTEDIT = 201, it_FOLDER = 202, it_RECTANGLE = 203, it_LINKED_BUTTON = 204, it_PICTURE = 205,
        it_OPTION_BUTTON = 206, it_MATRIX = 207, it_BUTTON_COMBO = 208
    }
    public enum BoDataType
    {
        dt_SHORT_NUMBER = 0, dt_LONG_NUMBER = 1, dt_QUANTITY = 2, dt_PRICE = 3, dt_RATE = 4, dt_MEASURE = 5, dt_SUM = 6,
        dt_PERCENT = 7, dt_SHORT_TEXT = 8, dt_LONG_TEXT = 9, dt_DATE = 10, dt_MEMO = 11
    }
    public enum BoFieldsType
    {
        ft_NotDefined = 0, ft_AlphaNumeric = 1, ft_Text = 2, ft_Date = 3, ft_Float = 4, ft_Quantity = 5, ft_Price = 6,
        ft_Rate = 7, ft_Measure = 8, ft_Sum = 9, ft_Percent = 10, ft_Integer = 11, ft_ShortNumber = 12
    }
    public enum BoGridColumnType { gct_EditText = 0, gct_ComboBox = 1, gct_CheckBox = 2, gct_LinkedButton = 3, gct_Picture = 4 }
    public enum BoMatrixSelect { ms_None = 0, ms_Single = 1, ms_Auto = 2 }
    public enum BoOrderType { ot_RowOrder = 0, ot_SelectionOrder = 1 }
    public enum BoSearchKey { psk_Index = 0, psk_ByValue = 1, psk_ByDescription = 2 }
    public enum BoCellClickType { ct_Regular = 0, ct_Linked = 1 }
    public enum BoCreatableObjectType { cot_MenuCreationParams = 0 }
    public enum BoDataTableXmlSelect { dxs_All = 0 }
    public enum BoMenuType { mt_STRING = 0, mt_POPUP = 1 }
    public enum BoExpandType { et_DescriptionOnly = 0, et_ValueOnly = 1, et_ValueDescription = 2 }
}
