// Stand-in for the SAP Business One UI API (SAPbouiCOM): its link to the DI API stand-in (Interop.SAPquadaTec).
// Company.GetDICompany connects a DI Company chosen by SAPBOUICOM_* environment variables; queries of data
// tables and DB data sources go through that company's Recordset.
using System;
using System.Collections.Generic;

namespace SAPbouiCOM
{
    internal static class Db
    {
        internal static object Connect(Company c)
        {
            string db = Company.Env("SAPBOUICOM_COMPANYDB"), t = Company.Env("SAPBOUICOM_DBTYPE");
            if (db == "") throw new InvalidOperationException("Aucune base société : définir SAPBOUICOM_COMPANYDB");
            var k = new SAPquadaTec.Company { Server = c.ServerName, CompanyDB = db, UserName = c.UserName, Password = Company.Env("SAPBOUICOM_PASSWORD") };
            if (t != "") k.DbServerType = (SAPquadaTec.BoDataServerTypes)Enum.Parse(typeof(SAPquadaTec.BoDataServerTypes), t, true);
            if (k.Connect() != 0) throw new InvalidOperationException("Connexion DI impossible : " + k.GetLastErrorDescription());
            return k;
        }

        // Columns (name and kind from the DI field type) and rows of a query's result.
        internal static Tuple<List<DataColumn>, List<object[]>> Query(Application app, string sql)
        {
            var co = (SAPquadaTec.Company)app.Company.GetDICompany();
            var rs = (SAPquadaTec.Recordset)co.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset);
            rs.DoQuery(sql);
            var cols = new List<DataColumn>();
            var rows = new List<object[]>();
            int n = rs.Fields.Count;
            for (int i = 0; i < n; i++)
            {
                var f = rs.Fields.Item(i);
                string ty = f.Type.ToString();
                var k = ty.EndsWith("Date") ? BoFieldsType.ft_Date : ty.EndsWith("Float") ? BoFieldsType.ft_Float
                    : ty.EndsWith("Numeric") ? BoFieldsType.ft_Integer : ty.EndsWith("Memo") ? BoFieldsType.ft_Text : BoFieldsType.ft_AlphaNumeric;
                cols.Add(new DataColumn { Name = f.Name, Type = k, MaxLength = k == BoFieldsType.ft_AlphaNumeric ? 254 : 0 });
            }
            for (; !rs.EoF; rs.MoveNext())
            {
                var r = new object[n];
                for (int i = 0; i < n; i++) r[i] = rs.Fields.Item(i).Value;
                rows.Add(r);
            }
            return Tuple.Create(cols, rows);
        }
    }
}
