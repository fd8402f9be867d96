// Stand-in for the SAP Business One UI API (SAPbouiCOM): LoadBatchActions and Form.GetAsXML, on the form XML
// that LorriNo builds and its .srf files. Names are matched without regard to case:
// <Application><forms><action type="add|update"><form uid FormType title visible left top width height
//   client_width client_height BorderStyle mode AutoManaged>
//  <datasources><userdatasources><action type="add"><datasource uid type size/></action></userdatasources>
//   <dbdatasources><action type="add"><datasource tablename/></action></dbdatasources>
//   <DataTables><DataTable Uid><Query>SQL</Query> or <Columns>…<Rows>… (as SerializeAsXML)</DataTable></DataTables></datasources>
//  <items><action type="add|update"><item uid type left top width height visible enabled ForeColor DisplayDesc>
//   <databind databound table alias/> (here or in specific)
//   <specific caption val_on val_off SelectionMode CollapseLevel DataTable ExpandType…>
//    <ValidValues><action type="add"><ValidValue value description/></action></ValidValues>
//    <columns><action type="add"><column uid type><ValidValues>…</ValidValues></column></action></columns></specific>
//  </item></action></items><Settings Enabled MatrixUID/></form></action></forms></Application>
// Other attributes set the same-named property of the form, item or Specific when it has one (an enum takes a
// name or a number). Errors go to GetLastBatchResults, "<result><errors/></result>" when there are none.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace SAPbouiCOM
{
    /// <summary>
    /// Reads the form XML given to LoadBatchActions. Each form action adds or updates a form, then
    /// fills in its data sources, data tables, items, item specifics, combo box and matrix column
    /// values, and settings, with attributes set by reflection on same-named properties. A form
    /// that throws is recorded as an error message, and an added form is taken out again, while the
    /// other forms still load. ToXml writes a form back in the same shape.
    /// </summary>
    internal static class Batch
    {
        static IEnumerable<XElement> Els(XElement x, string n) =>
            x?.Elements().Where(e => string.Equals(e.Name.LocalName, n, StringComparison.OrdinalIgnoreCase)) ?? Enumerable.Empty<XElement>();
        static XElement El(XElement x, string n) => Els(x, n).FirstOrDefault();
        static string A(XElement x, string n) => x?.Attributes().FirstOrDefault(a => string.Equals(a.Name.LocalName, n, StringComparison.OrdinalIgnoreCase))?.Value;
        static IEnumerable<XElement> Acts(XElement x, string list, string child, string type) =>
            Els(El(x, list), "action").Where(a => string.Equals(A(a, "type") ?? "add", type, StringComparison.OrdinalIgnoreCase)).SelectMany(a => Els(a, child));
        static bool B(string s) => s == "1" || "true".Equals(s, StringComparison.OrdinalIgnoreCase) || s == "Y";
        internal static T Enum<T>(string s) => (T)System.Enum.Parse(typeof(T), s, true);

        internal static string Load(Application app, string xml)
        {
            var errs = new List<string>();
            var root = XDocument.Parse(xml).Root;
            foreach (var act in Els(El(root, "forms"), "action"))
                foreach (var fx in Els(act, "form"))
                    try { DoForm(app, fx, (A(act, "type") ?? "add").ToLowerInvariant()); }
                    catch (Exception e) { errs.Add(e.Message); }
            return errs.Count == 0 ? "<result><errors/></result>"
                : new XElement("result", new XElement("errors", errs.Select(m => new XElement("error", new XAttribute("code", -1), new XAttribute("descr", m))))).ToString(SaveOptions.DisableFormatting);
        }

        // Sets each attribute on the writable public property of that name (underscores ignored).
        static void Apply(object o, XElement x, Form f)
        {
            foreach (var a in x?.Attributes() ?? Enumerable.Empty<XAttribute>())
            {
                var p = o.GetType().GetProperties().FirstOrDefault(q => string.Equals(q.Name, a.Name.LocalName.Replace("_", ""), StringComparison.OrdinalIgnoreCase));
                if (p?.GetSetMethod() == null) continue;
                var t = p.PropertyType; string v = a.Value;
                p.SetValue(o, t == typeof(string) ? v : t == typeof(bool) ? B(v) : t.IsEnum ? System.Enum.Parse(t, v, true)
                    : t == typeof(DataTable) ? f.DataSources.DataTables.Item(v) : (object)int.Parse(v, CultureInfo.InvariantCulture));
            }
        }

        static void DoForm(Application app, XElement fx, string type)
        {
            string uid = A(fx, "uid");
            Form f;
            if (type == "add")
            {
                if (string.IsNullOrEmpty(uid)) throw new ArgumentException("Form - uid manquant");
                f = app.Forms.Add(uid);
                f.TypeEx = A(fx, "FormType") ?? uid;
                f.BorderStyle = BoFormBorderStyle.fbs_Sizable;
            }
            else f = app.Forms.Item(uid);
            try { Fill(app, f, fx, type); }
            catch { if (type == "add") app.Forms.List.Remove(f); throw; }
        }

        static void Fill(Application app, Form f, XElement fx, string type)
        {
            Apply(f, fx, f);
            if (A(fx, "width") == null && A(fx, "client_width") != null) f.Width = f.ClientWidth;
            if (A(fx, "client_width") == null && A(fx, "width") != null) f.ClientWidth = f.Width;
            if (A(fx, "height") == null && A(fx, "client_height") != null) f.Height = f.ClientHeight;
            if (A(fx, "client_height") == null && A(fx, "height") != null) f.ClientHeight = f.Height;

            var ds = El(fx, "datasources");
            foreach (var d in Acts(ds, "userdatasources", "datasource", "add"))
                f.DataSources.UserDataSources.Add(A(d, "uid"), Enum<BoDataType>(A(d, "type") ?? "dt_SHORT_TEXT"), int.Parse(A(d, "size") ?? "0"));
            foreach (var d in Acts(ds, "dbdatasources", "datasource", "add"))
                f.DataSources.DBDataSources.Add(A(d, "tablename"));
            foreach (var d in Els(El(ds, "DataTables"), "DataTable"))
            {
                var dt = f.DataSources.DataTables.Add(A(d, "Uid"));
                var q = El(d, "Query");
                if (q != null) dt.ExecuteQuery(q.Value); else dt.Load(d);
            }

            foreach (var ix in Acts(fx, "items", "item", "add"))
                DoItem(f, f.Items.Add(A(ix, "uid"), Enum<BoFormItemTypes>(A(ix, "type"))), ix);
            foreach (var ix in Acts(fx, "items", "item", "update"))
                DoItem(f, f.Items.Item(A(ix, "uid")), ix);
            Apply(f.Settings, El(fx, "Settings"), f);
            if (type == "add" && f.Visible) app.Forms.Active = f;
        }

        static void DoItem(Form f, Item it, XElement ix)
        {
            Apply(it, ix, f);
            var s = El(ix, "specific");
            Apply(it.Specific, s, f);
            var db = El(s, "databind") ?? El(ix, "databind");
            if (db != null && it.Specific is ValueItem v) v.DataBind.SetBound(B(A(db, "databound")), A(db, "table") ?? "", A(db, "alias") ?? "");
            if (it.Specific is ComboBox cb) AddValues(cb.ValidValues, s);
            if (it.Specific is Matrix m)
                foreach (var c in Acts(s, "columns", "column", "add"))
                    AddValues(m.Columns.Add(A(c, "uid"), Enum<BoFormItemTypes>(A(c, "type") ?? "it_EDIT")).ValidValues, c);
        }

        static void AddValues(ValidValues vv, XElement x)
        {
            foreach (var v in Acts(x, "ValidValues", "ValidValue", "add")) vv.Add(A(v, "value"), A(v, "description") ?? A(v, "value"));
        }

        /// <summary>
        /// GetAsXML in the client describes the whole form; this writes only the listed form and
        /// item attributes, captions and bindings. It leaves out valid values, matrix columns, data
        /// tables and other item properties.
        /// </summary>
        internal static string ToXml(Form f)
        {
            XAttribute At(string n, object v) => new XAttribute(n, v is bool b ? (b ? "1" : "0") : v is System.Enum e ? (object)Convert.ToInt32(e) : v);
            return new XElement("Application", new XElement("forms", new XElement("action", At("type", "add"),
                new XElement("form", At("uid", f.UniqueID), At("FormType", f.TypeEx), At("title", f.Title), At("visible", f.Visible),
                    At("left", f.Left), At("top", f.Top), At("width", f.Width), At("height", f.Height), At("client_width", f.ClientWidth),
                    At("client_height", f.ClientHeight), At("BorderStyle", f.BorderStyle), At("mode", f.Mode),
                    new XElement("datasources",
                        new XElement("userdatasources", new XElement("action", At("type", "add"), f.DataSources.UserDataSources.List.Select(u =>
                            new XElement("datasource", At("uid", u.UID), At("type", u.DataType), At("size", u.Length))))),
                        new XElement("dbdatasources", new XElement("action", At("type", "add"), f.DataSources.DBDataSources.List.Select(d =>
                            new XElement("datasource", At("tablename", d.TableName)))))),
                    new XElement("items", new XElement("action", At("type", "add"), f.Items.List.Select(i =>
                        new XElement("item", At("uid", i.UniqueID), At("type", i.Type), At("left", i.Left), At("top", i.Top), At("width", i.Width),
                            At("height", i.Height), At("visible", i.Visible), At("enabled", i.Enabled),
                            new XElement("specific", i.Specific.GetType().GetProperty("Caption") is var p && p != null ? At("caption", p.GetValue(i.Specific) ?? "") : null,
                                i.Specific is ValueItem v ? new XElement("databind", At("databound", v.DataBind.DataBound), At("table", v.DataBind.TableName), At("alias", v.DataBind.Alias)) : null))))),
                    new XElement("Settings", At("Enabled", f.Settings.Enabled), At("MatrixUID", f.Settings.MatrixUID)))))).ToString(SaveOptions.DisableFormatting);
        }
    }
}
