// Stand-in for the SAP Business One UI API (SAPbouiCOM): the client application, its forms, items, menus,
// event filters and events, holding everything in memory. Members are the ones LorriNo calls.
// The host (a test or the README example) plays the client through these stand-in members:
//   Application.Current (get/set): the running client, returned by SboGuiApi.GetApplication.
//   app.RaiseItemEvent(formUID, eventType, itemUID, beforeAction, colUID, row, modifiers, selectedObjects) →
//   BubbleEvent (et_CHOOSE_FROM_LIST gives a ChooseFromListEvent carrying selectedObjects, a form's DataTable),
//   app.RaiseMenuEvent(menuUID, beforeAction), app.RaiseFormDataEvent(formUID, eventType, beforeAction),
//   app.RaiseRightClickEvent(formUID, itemUID, beforeAction), app.RaiseAppEvent(type);
//   Item.Click, EditText.ClickPicker, Form.Select, Form.Close and ActivateMenuItem raise their events too; system
//   menus open no form. Setting MetadataAutoRefresh on closes every form, as the client reloading metadata.
//   Events reach the add-on only when SetFilter's set lets them (default: every event of every form).
//   app.MessageBoxReply (0 = the default button) answers MessageBox; app.LastMessageBox, StatusBar.LastText and
//   StatusBar.LastType tell what was shown.
// Company.GetDICompany connects a DI Company (Interop.SAPquadaTec) from environment variables:
//   SAPBOUICOM_COMPANYDB (required), SAPBOUICOM_SERVER, SAPBOUICOM_USER, SAPBOUICOM_PASSWORD, SAPBOUICOM_DBTYPE
//   (a BoDataServerTypes name), SAPBOUICOM_INSTALLATIONID (Company.InstallationId).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace SAPbouiCOM
{
    /// <summary>
    /// Simulates the UI client in memory. SboGuiApi hands out one shared Application. Its Raise*
    /// methods and Fire build the event objects, check them against the event filters, call the
    /// add-on's handlers and return the BubbleEvent those handlers leave. Menus, forms, data and
    /// the status bar keep their state in plain objects, while MessageBox, the status bar and the
    /// progress bar only record what would be shown. The classes here derive from a
    /// MarshalByRefObject whose lease never expires, so their objects stay usable across
    /// application domains.
    /// </summary>
    public abstract class UiObject : MarshalByRefObject
    {
        public override object InitializeLifetimeService() => null;
    }

    public class SboGuiApi : UiObject
    {
        string cnx;
        /// <summary>
        /// Only keeps the string, unlike the client API, which connects here to a running client
        /// and fails when none answers.
        /// </summary>
        public void Connect(string sConnectionString)
        {
            if (string.IsNullOrEmpty(sConnectionString)) throw new ArgumentException("Chaîne de connexion vide");
            cnx = sConnectionString;
        }
        public Application GetApplication(int ApplicationId = -1)
        {
            if (cnx == null) throw new InvalidOperationException("SboGuiApi non connecté");
            return Application.Current ?? (Application.Current = new Application());
        }
    }

    public delegate void ItemEventHandler(string FormUID, ref ItemEvent pVal, ref bool BubbleEvent);
    public delegate void MenuEventHandler(ref MenuEvent pVal, ref bool BubbleEvent);
    public delegate void FormDataEventHandler(ref BusinessObjectInfo BusinessObjectInfo, ref bool BubbleEvent);
    public delegate void RightClickEventHandler(ref ContextMenuInfo eventInfo, ref bool BubbleEvent);
    public delegate void AppEventHandler(BoAppEventTypes EventType);

    public class Application : UiObject
    {
        public static Application Current { get; set; }
        public Application() { Forms = new Forms(this); Menus = new Menus(this); Company = new Company(); }

        public Forms Forms { get; }
        public Menus Menus { get; }
        public Company Company { get; }
        public StatusBar StatusBar { get; } = new StatusBar();
        public Desktop Desktop { get; } = new Desktop();
        bool refresh = true;
        public bool MetadataAutoRefresh
        {
            get => refresh;
            set { refresh = value; if (value) foreach (Form f in Forms) if (Forms.List.Contains(f)) f.Close(); }
        }
        public int MessageBoxReply { get; set; }
        public string LastMessageBox { get; private set; }

        public event ItemEventHandler ItemEvent;
        public event MenuEventHandler MenuEvent;
        public event FormDataEventHandler FormDataEvent;
        public event RightClickEventHandler RightClickEvent;
        public event AppEventHandler AppEvent;

        /// <summary>
        /// Shows nothing and does not wait, and the captions are ignored. The reply is
        /// MessageBoxReply, or DefaultBtn when MessageBoxReply is 0 or less, where the client shows
        /// a modal box and returns the button the user pressed.
        /// </summary>
        public int MessageBox(string Text, int DefaultBtn = 1, string Btn1Caption = "Ok", string Btn2Caption = "", string Btn3Caption = "")
        {
            LastMessageBox = Text;
            return MessageBoxReply > 0 ? MessageBoxReply : DefaultBtn;
        }
        public void SetStatusBarMessage(string Text, BoMessageTime Seconds = BoMessageTime.bmt_Medium, bool IsError = true) =>
            StatusBar.SetText(Text, Seconds, IsError ? BoStatusBarMessageType.smt_Error : BoStatusBarMessageType.smt_Success);

        /// <summary>
        /// Only menu creation parameters can be made here; any other type throws
        /// NotSupportedException, unlike the client, which creates the other creatable types too.
        /// </summary>
        public object CreateObject(BoCreatableObjectType Object)
        {
            if (Object == BoCreatableObjectType.cot_MenuCreationParams) return new MenuCreationParams();
            throw new NotSupportedException(Object.ToString());
        }

        string batchResult = "<result><errors/></result>";
        public void LoadBatchActions(string XmlStr) => batchResult = Batch.Load(this, XmlStr);
        public string GetLastBatchResults() => batchResult;

        EventFilters filters;
        public EventFilters GetFilter()
        {
            if (filters == null) { filters = new EventFilters(); filters.Add(BoEventTypes.et_ALL_EVENTS).AddEx("ALL_FORMS"); }
            return filters;
        }
        public void SetFilter(EventFilters Filters = null) => filters = Filters;
        internal bool Passes(BoEventTypes et, string formType) =>
            GetFilter().List.Any(f => (f.EventType == et || f.EventType == BoEventTypes.et_ALL_EVENTS)
                && (formType == null || f.Count == 0 || f.Forms.Contains("ALL_FORMS") || f.Forms.Contains(formType)));

        public void ActivateMenuItem(string MenuUID)
        {
            if (RaiseMenuEvent(MenuUID, true)) RaiseMenuEvent(MenuUID, false);
        }

        // Host side: each Raise* returns the BubbleEvent the add-on left (True when nothing handled it).
        public bool RaiseItemEvent(string FormUID, BoEventTypes EventType, string ItemUID = "", bool BeforeAction = true,
            string ColUID = "", int Row = -1, BoModifiersEnum Modifiers = BoModifiersEnum.mt_None, DataTable SelectedObjects = null)
        {
            var f = Forms.Item(FormUID);
            Forms.Active = f;
            return Fire(f, EventType, BeforeAction, ItemUID, ColUID, Row, Modifiers, SelectedObjects);
        }
        internal bool Fire(Form f, BoEventTypes et, bool before, string item = "", string col = "", int row = -1, BoModifiersEnum mod = BoModifiersEnum.mt_None, DataTable sel = null)
        {
            bool bubble = true;
            if (ItemEvent == null || !Passes(et, f.TypeEx)) return true;
            var e = et == BoEventTypes.et_CHOOSE_FROM_LIST ? new ChooseFromListEvent { SelectedObjects = sel } : new SAPbouiCOM.ItemEvent();
            e.FormUID = f.UniqueID; e.FormTypeEx = f.TypeEx; e.ItemUID = item ?? ""; e.ColUID = col ?? ""; e.Row = row; e.EventType = et; e.BeforeAction = before; e.Modifiers = mod;
            ItemEvent(f.UniqueID, ref e, ref bubble);
            return bubble;
        }
        internal bool Both(Form f, BoEventTypes et, string item = "", string col = "", int row = -1)
        {
            if (!Fire(f, et, true, item, col, row)) return false;
            Fire(f, et, false, item, col, row);
            return true;
        }
        public bool RaiseMenuEvent(string MenuUID, bool BeforeAction = true)
        {
            bool bubble = true;
            if (MenuEvent == null || !Passes(BoEventTypes.et_MENU_CLICK, null)) return true;
            var e = new SAPbouiCOM.MenuEvent { MenuUID = MenuUID, BeforeAction = BeforeAction };
            MenuEvent(ref e, ref bubble);
            return bubble;
        }
        public bool RaiseFormDataEvent(string FormUID, BoEventTypes EventType, bool BeforeAction = true)
        {
            bool bubble = true;
            var f = Forms.Item(FormUID);
            if (FormDataEvent == null || !Passes(EventType, f.TypeEx)) return true;
            var e = new BusinessObjectInfo { FormUID = FormUID, FormTypeEx = f.TypeEx, EventType = EventType, BeforeAction = BeforeAction };
            FormDataEvent(ref e, ref bubble);
            return bubble;
        }
        public bool RaiseRightClickEvent(string FormUID, string ItemUID = "", bool BeforeAction = true, string ColUID = "", int Row = -1)
        {
            bool bubble = true;
            var f = Forms.Item(FormUID);
            Forms.Active = f;
            if (RightClickEvent == null || !Passes(BoEventTypes.et_RIGHT_CLICK, f.TypeEx)) return true;
            var e = new ContextMenuInfo { FormUID = FormUID, ItemUID = ItemUID, ColUID = ColUID, Row = Row, BeforeAction = BeforeAction, EventType = BoEventTypes.et_RIGHT_CLICK };
            RightClickEvent(ref e, ref bubble);
            return bubble;
        }
        public void RaiseAppEvent(BoAppEventTypes EventType) => AppEvent?.Invoke(EventType);
    }

    public class Company : UiObject
    {
        internal static string Env(string n, string d = "") => Environment.GetEnvironmentVariable(n) ?? d;
        object di;
        public string ServerName => Env("SAPBOUICOM_SERVER", "localhost");
        public string UserName => Env("SAPBOUICOM_USER", "manager");
        public string InstallationId => Env("SAPBOUICOM_INSTALLATIONID");
        public bool EnableAlerts { get; set; } = true;
        // The context that the DI Company's SetSboLoginContext receives: "Key=Value;" pairs.
        public string GetConnectionContext(string sCookie) =>
            $"Server={ServerName};CompanyDB={Env("SAPBOUICOM_COMPANYDB")};UserName={UserName};Password={Env("SAPBOUICOM_PASSWORD")};DbServerType={Env("SAPBOUICOM_DBTYPE")};Cookie={sCookie}";
        public object GetDICompany() => di ?? (di = Db.Connect(this));
    }

    public class Desktop : UiObject
    {
        /// <summary>
        /// Fixed sizes, unlike the client, which gives the size of its own main window.
        /// </summary>
        public int Width { get; set; } = 1280;
        public int Height { get; set; } = 1024;
        public string Title { get; set; } = Company.Env("SAPBOUICOM_COMPANYDB");
    }

    public class StatusBar : UiObject
    {
        public string LastText { get; private set; }
        public BoStatusBarMessageType LastType { get; private set; }
        public void SetText(string Text, BoMessageTime Seconds = BoMessageTime.bmt_Medium, BoStatusBarMessageType Type = BoStatusBarMessageType.smt_Error)
        { LastText = Text; LastType = Type; }
        /// <summary>
        /// Stoppable is ignored and no bar is shown, where the client shows a progress bar that the
        /// user can stop when Stoppable is true.
        /// </summary>
        public ProgressBar CreateProgressBar(string Text, int Maximum, bool Stoppable) => new ProgressBar { Text = Text, Maximum = Maximum };
    }

    public class ProgressBar : UiObject
    {
        public string Text { get; set; }
        public int Maximum { get; set; }
        public int Value { get; set; }
        public bool Stopped { get; private set; }
        public void Stop() => Stopped = true;
    }

    public class MenuCreationParams : UiObject
    {
        public string UniqueID { get; set; } = "";
        public string String { get; set; } = "";
        public BoMenuType Type { get; set; }
        public int Position { get; set; } = -1;
        public string Image { get; set; } = "";
    }

    public class MenuItem : UiObject
    {
        readonly Application app;
        internal MenuItem(Application a, MenuCreationParams p) { app = a; UID = p.UniqueID; String = p.String; Type = p.Type; Image = p.Image; Children = new Menus(a); }
        internal readonly Menus Children;
        public string UID { get; }
        public string String { get; set; }
        public BoMenuType Type { get; }
        public string Image { get; set; }
        public bool Enabled { get; set; } = true;
        public Menus SubMenus => Type == BoMenuType.mt_POPUP || Children.Count > 0 ? Children : null;
        public void Activate() => app.ActivateMenuItem(UID);
    }

    // Item by index looks at this level; by UID it looks through the whole tree below.
    public class Menus : UiObject, IEnumerable
    {
        readonly Application app;
        readonly List<MenuItem> list = new List<MenuItem>();
        internal Menus(Application a) { app = a; }
        public int Count => list.Count;
        MenuItem Find(string uid) => list.FirstOrDefault(m => m.UID == uid) ?? list.Select(m => m.Children.Find(uid)).FirstOrDefault(m => m != null);
        public MenuItem Item(object Index) => Index is string s ? Find(s) ?? throw new ArgumentException("Menu introuvable : " + s) : list[Convert.ToInt32(Index)];
        public bool Exists(string UniqueID) => Find(UniqueID) != null;
        public MenuItem AddEx(MenuCreationParams oParams)
        {
            if (app.Menus.Exists(oParams.UniqueID)) throw new InvalidOperationException("Menu déjà existant : " + oParams.UniqueID);
            var m = new MenuItem(app, oParams);
            list.Insert(oParams.Position < 0 || oParams.Position > list.Count ? list.Count : oParams.Position, m);
            return m;
        }
        public void RemoveEx(string UniqueID)
        {
            if (list.RemoveAll(m => m.UID == UniqueID) == 0)
            {
                var p = list.FirstOrDefault(m => m.Children.Exists(UniqueID)) ?? throw new ArgumentException("Menu introuvable : " + UniqueID);
                p.Children.RemoveEx(UniqueID);
            }
        }
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class EventFilters : UiObject
    {
        internal readonly List<EventFilter> List = new List<EventFilter>();
        public int Count => List.Count;
        public EventFilter Item(object Index) => List[Convert.ToInt32(Index)];
        public EventFilter Add(BoEventTypes oEventType)
        {
            var f = List.FirstOrDefault(x => x.EventType == oEventType);
            if (f == null) List.Add(f = new EventFilter(oEventType));
            return f;
        }
    }
    public class EventFiltersClass : EventFilters { }

    public class EventFilter : UiObject
    {
        internal readonly List<string> Forms = new List<string>();
        internal EventFilter(BoEventTypes t) { EventType = t; }
        public BoEventTypes EventType { get; }
        public int Count => Forms.Count;
        public EventForm Item(object Index) => new EventForm(Forms[Convert.ToInt32(Index)]);
        public void AddEx(string FormType) { if (!Forms.Contains(FormType)) Forms.Add(FormType); }
    }

    public class EventForm : UiObject
    {
        internal EventForm(string s) { StringValue = s; }
        public string StringValue { get; }
    }

    public class ItemEvent : UiObject
    {
        public string FormUID { get; internal set; }
        public string FormTypeEx { get; internal set; }
        public string ItemUID { get; internal set; }
        public string ColUID { get; internal set; }
        public int Row { get; internal set; }
        public BoEventTypes EventType { get; internal set; }
        public bool BeforeAction { get; internal set; }
        public BoModifiersEnum Modifiers { get; internal set; }
    }

    // The ItemEvent of et_CHOOSE_FROM_LIST: the rows the user chose (RaiseItemEvent's SelectedObjects).
    public class ChooseFromListEvent : ItemEvent
    {
        public DataTable SelectedObjects { get; internal set; }
    }

    public class MenuEvent : UiObject
    {
        public string MenuUID { get; internal set; }
        public bool BeforeAction { get; internal set; }
    }

    public class BusinessObjectInfo : UiObject
    {
        public string FormUID { get; internal set; }
        public string FormTypeEx { get; internal set; }
        public BoEventTypes EventType { get; internal set; }
        public bool BeforeAction { get; internal set; }
    }

    public class ContextMenuInfo : UiObject
    {
        public string FormUID { get; internal set; }
        public string ItemUID { get; internal set; }
        public string ColUID { get; internal set; }
        public int Row { get; internal set; }
        public BoEventTypes EventType { get; internal set; }
        public bool BeforeAction { get; internal set; }
    }
}
