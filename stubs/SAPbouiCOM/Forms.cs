// Stand-in for the SAP Business One UI API (SAPbouiCOM): forms, items and the item kinds (Specific), holding
// their values in memory. An item bound by DataBind reads and writes its user or DB data source.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace SAPbouiCOM
{
    /// <summary>
    /// Forms holds every open form in one list, each Form holds its items, and each Item builds its
    /// Specific from the item type it is added with, while matrix cells are made on first use, per
    /// row. Select, Close and Item.Click raise their events through the owning Application, and
    /// when a before-event returns false the steps after it are skipped. Check boxes and option
    /// buttons keep their state as the ValOn or ValOff string, so it goes through the same Val as
    /// an edit text's value.
    /// </summary>
    public class Forms : UiObject, IEnumerable
    {
        internal readonly Application App;
        internal readonly List<Form> List = new List<Form>();
        internal Form Active;
        internal Forms(Application a) { App = a; }
        public int Count => List.Count;
        public Form Item(object Index)
        {
            if (Index is string s) return List.FirstOrDefault(f => f.UniqueID == s) ?? throw new ArgumentException("Form - formulaire introuvable : " + s);
            int i = Convert.ToInt32(Index);
            if (i < 0 || i >= List.Count) throw new ArgumentOutOfRangeException(nameof(Index), "Form - index invalide : " + i);
            return List[i];
        }
        // The form that has the focus: the last one selected, or else the last visible one opened.
        public Form ActiveForm => Active != null && List.Contains(Active) ? Active : List.LastOrDefault(f => f.Visible);
        public Form GetFormByTypeAndCount(object Type, int Count)
        {
            var l = List.Where(f => f.TypeEx == Convert.ToString(Type)).ToList();
            if (Count < 1 || Count > l.Count) throw new ArgumentException($"Form - pas de formulaire {Type} n° {Count}");
            return l[Count - 1];
        }
        public Form Add(string UniqueID, BoFormTypes Type = BoFormTypes.ft_Sizable)
        {
            if (List.Any(f => f.UniqueID == UniqueID)) throw new InvalidOperationException("Form - UID déjà utilisé : " + UniqueID);
            var f = new Form(App, UniqueID, UniqueID);
            if (Type == BoFormTypes.ft_Fixed) f.BorderStyle = BoFormBorderStyle.fbs_Fixed;
            List.Add(f);
            return f;
        }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    public class FormSettings : UiObject
    {
        public string MatrixUID { get; set; } = "";
        public bool Enabled { get; set; }
    }

    public class Form : UiObject
    {
        internal readonly Application App;
        internal readonly Dictionary<string, bool> MenusEnabled = new Dictionary<string, bool>();
        internal Form(Application a, string uid, string type) { App = a; UniqueID = uid; TypeEx = type; Items = new Items(this); DataSources = new DataSources(this); }
        public string UniqueID { get; }
        public string TypeEx { get; internal set; }
        public string Title { get; set; } = "";
        public Items Items { get; }
        public DataSources DataSources { get; }
        public FormSettings Settings { get; } = new FormSettings();
        public BoFormMode Mode { get; set; } = BoFormMode.fm_OK_MODE;
        public bool Visible { get; set; } = true;
        public bool AutoManaged { get; set; }
        public int Left { get; set; }
        public int Top { get; set; }
        public int Width { get; set; } = 400;
        public int Height { get; set; } = 300;
        public int ClientWidth { get; set; } = 400;
        public int ClientHeight { get; set; } = 300;
        public int MaxWidth { get; set; }
        public int MaxHeight { get; set; }
        public BoFormStateEnum State { get; set; }
        public BoFormBorderStyle BorderStyle { get; set; }
        public string ActiveItem { get; set; } = "";
        /// <summary>
        /// Freeze does nothing in this stub, whereas in the UI API Freeze(true) holds back the
        /// form's redrawing until Freeze(false).
        /// </summary>
        public void Freeze(bool newVal) { }
        public void Update() { }
        public void EnableMenu(string MenuUID, bool EnableFlag) => MenusEnabled[MenuUID] = EnableFlag;
        public void Resize(int lWidth, int lHeight)
        {
            ClientWidth += lWidth - Width; ClientHeight += lHeight - Height;
            Width = lWidth; Height = lHeight;
        }
        public string GetAsXML() => Batch.ToXml(this);
        // Focus moves here: the form that had it gets FORM_DEACTIVATE, this one FORM_ACTIVATE.
        public void Select()
        {
            var old = App.Forms.ActiveForm;
            if (old == this) return;
            if (old != null) App.Both(old, BoEventTypes.et_FORM_DEACTIVATE);
            App.Forms.Active = this;
            App.Both(this, BoEventTypes.et_FORM_ACTIVATE);
        }
        // FORM_CLOSE (cancellable in its before-action) then FORM_UNLOAD, and the form is gone.
        public void Close()
        {
            if (!App.Forms.List.Contains(this)) throw new InvalidOperationException("Form - formulaire déjà fermé : " + UniqueID);
            if (!App.Both(this, BoEventTypes.et_FORM_CLOSE)) return;
            App.Both(this, BoEventTypes.et_FORM_UNLOAD);
            App.Forms.List.Remove(this);
        }
    }

    public class Items : UiObject, IEnumerable
    {
        internal readonly Form Form;
        internal readonly List<Item> List = new List<Item>();
        internal Items(Form f) { Form = f; }
        public int Count => List.Count;
        public Item Item(object Index)
        {
            if (Index is string s) return List.FirstOrDefault(i => i.UniqueID == s) ?? throw new ArgumentException("Item - introuvable : " + s);
            return List[Convert.ToInt32(Index)];
        }
        public Item Add(string UniqueID, BoFormItemTypes Type)
        {
            if (List.Any(i => i.UniqueID == UniqueID)) throw new InvalidOperationException("Item - UID déjà utilisé : " + UniqueID);
            var it = new Item(Form, UniqueID, Type);
            List.Add(it);
            return it;
        }
        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    public class Item : UiObject
    {
        internal readonly Form Form;
        internal Item(Form f, string uid, BoFormItemTypes t)
        {
            Form = f; UniqueID = uid; Type = t;
            switch (t)
            {
                case BoFormItemTypes.it_EDIT: case BoFormItemTypes.it_EXTEDIT: Specific = new EditText(this); break;
                case BoFormItemTypes.it_BUTTON: Specific = new Button(this); break;
                case BoFormItemTypes.it_COMBO_BOX: Specific = new ComboBox(this); break;
                case BoFormItemTypes.it_BUTTON_COMBO: Specific = new ButtonCombo(this); break;
                case BoFormItemTypes.it_CHECK_BOX: Specific = new CheckBox(this); break;
                case BoFormItemTypes.it_OPTION_BUTTON: Specific = new OptionBtn(this); break;
                case BoFormItemTypes.it_LINKED_BUTTON: Specific = new LinkedButton(this); break;
                case BoFormItemTypes.it_MATRIX: Specific = new Matrix(this); break;
                case BoFormItemTypes.it_GRID: Specific = new Grid(this); break;
                // Folders, pictures, rectangles and any other kind get a StaticText here, whereas
                // the UI API gives a folder a Folder and a picture a PictureBox.
                default: Specific = new StaticText(this); break;
            }
        }
        public string UniqueID { get; }
        public BoFormItemTypes Type { get; }
        public object Specific { get; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public int Left { get; set; }
        public int Top { get; set; }
        public int Width { get; set; } = 80;
        public int Height { get; set; } = 15;
        public int ForeColor { get; set; } = -1;
        public bool DisplayDesc { get; set; }
        public void Refresh() { }
        // A click on an enabled, visible item: et_CLICK, then for buttons, check boxes and option buttons
        // et_ITEM_PRESSED (a check box toggles, an option button is selected between its two events); a form closed
        // by the before-action gets no after-action.
        public void Click(BoCellClickType ClickType = BoCellClickType.ct_Regular)
        {
            if (!Enabled || !Visible) return;
            var app = Form.App;
            if (!app.RaiseItemEvent(Form.UniqueID, BoEventTypes.et_CLICK, UniqueID)) return;
            app.RaiseItemEvent(Form.UniqueID, BoEventTypes.et_CLICK, UniqueID, false);
            if (!(Specific is Button || Specific is ButtonCombo || Specific is CheckBox || Specific is OptionBtn)) return;
            if (!app.RaiseItemEvent(Form.UniqueID, BoEventTypes.et_ITEM_PRESSED, UniqueID)) return;
            if (Specific is CheckBox c) c.Checked = !c.Checked;
            if (Specific is OptionBtn o) o.Selected = true;
            if (!app.Forms.List.Contains(Form)) return;
            app.RaiseItemEvent(Form.UniqueID, BoEventTypes.et_ITEM_PRESSED, UniqueID, false);
        }
    }

    public abstract class ItemSpecific : UiObject
    {
        internal readonly Item Item;
        internal ItemSpecific(Item i) { Item = i; }
    }

    public class DataBind : UiObject
    {
        public bool DataBound { get; set; }
        public string TableName { get; set; } = "";
        public string Alias { get; set; } = "";
        public void SetBound(bool Bound, string TableName = "", string Alias = "") { DataBound = Bound; this.TableName = TableName ?? ""; this.Alias = Alias ?? ""; }
    }

    // An item holding a value: its own, or that of the data source it is bound to.
    public abstract class ValueItem : ItemSpecific
    {
        string own = "";
        internal ValueItem(Item i) : base(i) { }
        public DataBind DataBind { get; } = new DataBind();
        internal string Val
        {
            get
            {
                if (!DataBind.DataBound || Item == null) return own;
                var ds = Item.Form.DataSources;
                if (DataBind.TableName == "") return ds.UserDataSources.Item(DataBind.Alias).ValueEx;
                var db = ds.DBDataSources.Item(DataBind.TableName);
                return db.GetValue(DataBind.Alias, db.Offset);
            }
            set
            {
                value = value ?? "";
                if (!DataBind.DataBound || Item == null) { own = value; return; }
                var ds = Item.Form.DataSources;
                if (DataBind.TableName == "") ds.UserDataSources.Item(DataBind.Alias).ValueEx = value;
                else { var db = ds.DBDataSources.Item(DataBind.TableName); db.SetValue(DataBind.Alias, db.Offset, value); }
            }
        }
    }

    public class EditText : ValueItem
    {
        internal EditText(Item i) : base(i) { }
        public string Value { get => Val; set => Val = value; }
        public string String { get => Val; set => Val = value; }
        public bool Active
        {
            get => Item != null && Item.Form.ActiveItem == Item.UniqueID;
            set { if (Item == null) return; if (value) Item.Form.ActiveItem = Item.UniqueID; else if (Active) Item.Form.ActiveItem = ""; }
        }
        public void ClickPicker()
        {
            if (Item != null && Item.Form.App.RaiseItemEvent(Item.Form.UniqueID, BoEventTypes.et_PICKER_CLICKED, Item.UniqueID))
                Item.Form.App.RaiseItemEvent(Item.Form.UniqueID, BoEventTypes.et_PICKER_CLICKED, Item.UniqueID, false);
        }
    }

    public class StaticText : ItemSpecific
    {
        internal StaticText(Item i) : base(i) { }
        public string Caption { get; set; } = "";
    }

    public class Button : ItemSpecific
    {
        internal Button(Item i) : base(i) { }
        public string Caption { get; set; } = "";
    }

    public class LinkedButton : ItemSpecific
    {
        internal LinkedButton(Item i) : base(i) { }
        public string LinkedObjectType { get; set; } = "";
    }

    public class ValidValue : UiObject
    {
        internal ValidValue(string v, string d) { Value = v; Description = d; }
        public string Value { get; }
        public string Description { get; }
    }

    public class ValidValues : UiObject, IEnumerable
    {
        internal readonly List<ValidValue> List = new List<ValidValue>();
        public int Count => List.Count;
        internal int Find(object key, BoSearchKey k)
        {
            string s = Convert.ToString(key);
            int i = k == BoSearchKey.psk_Index ? (int.TryParse(s, out int n) ? n : -1)
                : List.FindIndex(v => k == BoSearchKey.psk_ByDescription ? v.Description == s : v.Value == s);
            if (i < 0 || i >= List.Count) throw new ArgumentException("ValidValues - valeur introuvable : " + s);
            return i;
        }
        public ValidValue Item(object Index) => List[Find(Index, Index is string ? BoSearchKey.psk_ByValue : BoSearchKey.psk_Index)];
        public ValidValue Add(string Value, string Description)
        {
            if (List.Any(v => v.Value == Value)) throw new InvalidOperationException("ValidValues - valeur déjà présente : " + Value);
            var v = new ValidValue(Value ?? "", Description ?? "");
            List.Add(v);
            return v;
        }
        public void Remove(object Index, BoSearchKey SearchKey = BoSearchKey.psk_ByValue) => List.RemoveAt(Find(Index, SearchKey));
        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    public class ComboBox : ValueItem
    {
        internal ComboBox(Item i, ValidValues vv = null) : base(i) { ValidValues = vv ?? new ValidValues(); }
        public ValidValues ValidValues { get; }
        public BoExpandType ExpandType { get; set; }
        public string Value => Val;
        public ValidValue Selected => ValidValues.List.FirstOrDefault(v => v.Value == Val);
        public void Select(object Value, BoSearchKey SearchKey = BoSearchKey.psk_ByValue)
        {
            var vv = ValidValues;
            Val = vv.List[vv.Find(Value, SearchKey)].Value;
        }
    }

    public class ButtonCombo : ComboBox
    {
        internal ButtonCombo(Item i) : base(i) { }
        public string Caption { get; set; } = "";
    }

    public class CheckBox : ValueItem
    {
        internal CheckBox(Item i) : base(i) { }
        public string Caption { get; set; } = "";
        public string ValOn { get; set; } = "Y";
        public string ValOff { get; set; } = "N";
        public bool Checked { get => Val == ValOn; set => Val = value ? ValOn : ValOff; }
    }

    // Option buttons bound to one user data source share it: the selected one holds its ValOn there.
    public class OptionBtn : ValueItem
    {
        internal OptionBtn(Item i) : base(i) { }
        public string Caption { get; set; } = "";
        public string ValOn { get; set; } = "Y";
        public string ValOff { get; set; } = "N";
        public bool Selected { get => Val == ValOn; set { if (value) Val = ValOn; else if (Selected) Val = ValOff; } }
    }

    public class Matrix : ItemSpecific
    {
        internal Matrix(Item i) : base(i) { Columns = new Columns(this); }
        public Columns Columns { get; }
        public int RowCount { get; private set; }
        /// <summary>
        /// Position is ignored here: rows are only counted onto the end, whereas the UI API inserts
        /// them at the given position, and cell values stay keyed by their old row numbers.
        /// </summary>
        public void AddRow(int RowCount = 1, int Position = -1) => this.RowCount += RowCount;
        public void Clear() { RowCount = 0; foreach (Column c in Columns) c.Cells.List.Clear(); }
    }

    public class Columns : UiObject, IEnumerable
    {
        readonly Matrix m;
        readonly List<Column> list = new List<Column>();
        internal Columns(Matrix m) { this.m = m; }
        public int Count => list.Count;
        public Column Item(object Index) => Index is string s ? list.FirstOrDefault(c => c.UniqueID == s) ?? throw new ArgumentException("Column - introuvable : " + s) : list[Convert.ToInt32(Index)];
        public Column Add(string UniqueID, BoFormItemTypes Type) { var c = new Column(m, UniqueID, Type); list.Add(c); return c; }
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class Column : UiObject
    {
        internal Column(Matrix m, string uid, BoFormItemTypes t) { UniqueID = uid; Type = t; Cells = new Cells(m, this); }
        public string UniqueID { get; }
        public BoFormItemTypes Type { get; }
        public Cells Cells { get; }
        public ValidValues ValidValues { get; } = new ValidValues();
    }

    // Rows are numbered from 1 to the matrix's RowCount; each cell holds its own value.
    public class Cells : UiObject
    {
        readonly Matrix m; readonly Column c;
        internal readonly Dictionary<int, Cell> List = new Dictionary<int, Cell>();
        internal Cells(Matrix m, Column c) { this.m = m; this.c = c; }
        public int Count => m.RowCount;
        public Cell Item(object Index)
        {
            int r = Convert.ToInt32(Index);
            if (r < 1 || r > m.RowCount) throw new ArgumentOutOfRangeException(nameof(Index), "Row - ligne invalide : " + r);
            if (!List.TryGetValue(r, out var cell))
                List[r] = cell = new Cell(c.Type == BoFormItemTypes.it_COMBO_BOX ? new ComboBox(null, c.ValidValues)
                    : c.Type == BoFormItemTypes.it_CHECK_BOX ? new CheckBox(null) : (object)new EditText(null));
            return cell;
        }
    }

    public class Cell : UiObject
    {
        internal Cell(object s) { Specific = s; }
        public object Specific { get; }
    }
}
