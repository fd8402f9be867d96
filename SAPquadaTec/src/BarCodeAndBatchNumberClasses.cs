/*
 * Declares managed wrappers for creatable COM classes, and the integer enums passed to them. Each
 * ComImport class's Guid selects the COM class that `new` creates, and every extern member
 * forwards straight to that object, with strings marshalled as BSTR. The classes work together in
 * three roles: data classes move their content as XML strings or files, parameter classes identify
 * a record, and service classes connect the two, with Get taking parameters and returning data
 * while Add takes data and returns parameters. Collections implement IEnumerable so foreach works,
 * and line-style classes pair SetCurrentLine with unindexed row properties.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Collections;
using System.Reflection;

namespace SAPquadaTec
{

    /// <summary>
    /// Record-style wrapper: GetByKey takes an int key and returns a bool, while Add, Update and
    /// Remove each return an int from the COM side. XML output goes through GetAsXML, SaveToFile or
    /// SaveXML.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("24AD49CD-DD3F-42CB-B745-5D6329BD0EDA")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class BanksClass : Banks, IBanks
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveToFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        /// <summary>
        /// pbstrFileName is passed by reference as In/Out, so the COM call may replace the caller's
        /// string and the new value is marshalled back. The argument must be a variable, not a
        /// literal.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveXML([MarshalAs(UnmanagedType.BStr), In, Out] ref string pbstrFileName);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetAsXML();

        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetByKey([In] int lAbsEntry);

        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Add();

        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Update();

        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Remove();
    }

    /// <summary>
    /// Data object of BarCodesServiceClass: that service's Get returns one, and its Add and Update
    /// take one. In this class its content moves as XML, out through ToXMLString or ToXMLFile and
    /// in through FromXMLString or FromXMLFile.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("A259CB72-2F50-4810-9CC1-02310AEC8CD9")]
    [ComImport]
    public class BarCodeClass : IBarCode, BarCode
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();

        /// <summary>
        /// The attribute order differs from the neighbouring members but has no meaning in C#; only
        /// the DispId value and the marshalling settings affect the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();

        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }
    /// <summary>
    /// Key object for BarCodesServiceClass: Get and Delete take one, and Add returns one, so the
    /// instance that Add hands back is what later lookups and deletes can use.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("48CAB971-6EB8-42FD-91B2-759E6ED18734")]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class BarCodeParamsClass : BarCodeParams, IBarCodeParams
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }

    /// <summary>
    /// GetList on BarCodesServiceClass returns this type. DefaultMember names Item as the default
    /// member for languages that honour it, but Item is a method, so C# callers must write
    /// Item(index) rather than use an indexer.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("8337FAA6-1E8F-4981-B404-A19A7F9874A3")]
    [DefaultMember("Item")]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class BarCodeParamsCollectionClass : BarCodeParamsCollection, IBarCodeParamsCollection, IEnumerable
    {
        /// <summary>
        /// DispId -4 is the standard COM new-enum identifier. The custom marshaler wraps the COM
        /// enumerator in an IEnumerator, so foreach yields each element as object and casts it to
        /// the loop variable's type, as in foreach (BarCodeParams p in list). TypeLibFunc flag 1 is
        /// FRestricted, which hides the member from scripting clients without affecting managed
        /// enumeration.
        /// </summary>
        [TypeLibFunc((short)1)]
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();

        /// <summary>
        /// DispId 0 is the COM default-value member. The index travels as a VARIANT whose type
        /// follows the boxed managed value, so passing 0 sends a 4-byte integer VARIANT.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BarCodeParams Item([MarshalAs(UnmanagedType.Struct), In] object vtIndex);

        /// <summary>
        /// Takes no argument and returns the new element as a BarCodeParams wrapper; the element is
        /// held by the COM collection, since this class keeps no managed list.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BarCodeParams Add();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
    }
    /// <summary>
    /// GetDataInterface returns an untyped IDispatch object selected by a
    /// BarCodesServiceDataInterfaces value, so callers cast the result before using it. The two
    /// FromXML variants take XML text or a file path in place of the enum.
    /// </summary>
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("6BD12448-8796-4700-A152-666984C3270D")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class BarCodesServiceClass : BarCodesService, IBarCodesService
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterface([In] BarCodesServiceDataInterfaces enumMSDI);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterfaceFromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterfaceFromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXMLString);

        /// <summary>
        /// Get and Add mirror each other: Get takes parameters and returns a barcode, and Add takes
        /// a barcode and returns parameters. Update takes the full barcode, while Delete needs only
        /// the parameters.
        /// </summary>
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BarCode Get([MarshalAs(UnmanagedType.Interface), In] BarCodeParams pIBarcodeParams);

        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BarCodeParams Add([MarshalAs(UnmanagedType.Interface), In] BarCode pIBarcode);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern void Update([MarshalAs(UnmanagedType.Interface), In] BarCode pIBarcode);

        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Delete([MarshalAs(UnmanagedType.Interface), In] BarCodeParams pIBarcodeParams);

        [DispId(14)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BarCodeParamsCollection GetList();
    }
    /// <summary>
    /// Members take their integer from their position: bsBarCode 0, bsBarCodeParamsCollection 1,
    /// bsBarCodeParams 2. Reordering or inserting a member therefore changes the number
    /// GetDataInterface receives.
    /// </summary>
    [Guid("74B1F676-0AC9-4F21-8F21-E6DAD701DE73")]
    public enum BarCodesServiceDataInterfaces
    {
        bsBarCode,
        bsBarCodeParamsCollection,
        bsBarCodeParams
    }

    /// <summary>
    /// Implicit values: bdsFromDueDate is 0 and bdsFromLastDunningRun is 1. Casting an int that has
    /// no member, such as 2, still compiles, and the 2 is what gets sent.
    /// </summary>
    [Guid("56C0CEBA-6B44-4F7E-88FD-EF40C12DD03B")]
    public enum BaseDateSelectEnum
    {
        bdsFromDueDate,
        bdsFromLastDunningRun
    }
    /// <summary>
    /// Data object of BatchNumberDetailsServiceClass, which returns it from Get and accepts it in
    /// Update. Like the barcode object, it moves in and out as XML.
    /// </summary>
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("D8FB6CAE-94FF-49EB-9B87-0FDDAAA8C165")]
    public class BatchNumberDetailClass : BatchNumberDetail, IBatchNumberDetail
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }
    /// <summary>
    /// Identifies the batch-detail record that BatchNumberDetailsServiceClass.Get loads; it is the
    /// only argument that Get takes.
    /// </summary>
    [Guid("0362FE87-4255-455E-A6C8-A356C252767B")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class BatchNumberDetailParamsClass : BatchNumberDetailParams, IBatchNumberDetailParams
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();

        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }
    /// <summary>
    /// Exposes only Get and Update among its record operations, so this class offers no member for
    /// creating or deleting a batch detail.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("60469EFE-3F0E-4B28-B387-6F6ADFB367DF")]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class BatchNumberDetailsServiceClass : BatchNumberDetailsService, IBatchNumberDetailsService
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterface([In] BatchNumberDetailsServiceDataInterfaces enumMSDI);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterfaceFromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterfaceFromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXMLString);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern void Update([MarshalAs(UnmanagedType.Interface), In] BatchNumberDetail pIBatchNumberDetail);

        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BatchNumberDetail Get([MarshalAs(UnmanagedType.Interface), In] BatchNumberDetailParams pIBatchNumberDetailParams);
    }
    /// <summary>
    /// bndsBatchNumberDetail is 0 and bndsBatchNumberDetailParams is 1 by position, and
    /// GetDataInterface receives that integer.
    /// </summary>
    [Guid("BBA98EA6-8E30-4B59-83FE-924DB068F8FF")]
    public enum BatchNumberDetailsServiceDataInterfaces
    {
        bndsBatchNumberDetail,
        bndsBatchNumberDetailParams
    }

    /// <summary>
    /// Line-style wrapper: SetCurrentLine takes an int, while BatchNumber, Quantity and
    /// BaseLineNumber take no index, so the row they address is state inside the COM object. Add
    /// here returns nothing, unlike the int-returning Add of the record classes.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("41172218-C619-4E35-9D03-59EAF1E0F300")]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class BatchNumbersClass : BatchNumbers, IBatchNumbers
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void SetCurrentLine(int LineNum);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void Add();
        public virtual extern string BatchNumber { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// Quantity is a double, so decimal fractions are inexact: adding 0.1 ten times gives
        /// 0.9999999999999999, not 1, and an exact equality check against such a total fails.
        /// </summary>
        public virtual extern double Quantity { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        public virtual extern int BaseLineNumber { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
    }
    /// <summary>
    /// Record wrapper with a narrower surface than BanksClass: it has Add and GetByKey but no
    /// Update or Remove, and it writes XML through SaveXML, GetAsXML and SaveToFile.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("CFAA1E6C-53D8-4C8E-A7DE-78ABE1601F30")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class BillOfExchangeTransactionClass : BillOfExchangeTransaction, IBillOfExchangeTransaction
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern void SaveXML([MarshalAs(UnmanagedType.BStr), In, Out] ref string FileName);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Add();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern bool GetByKey([In] int InternalKey);

        [DispId(19)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetAsXML();

        [DispId(20)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveToFile([MarshalAs(UnmanagedType.BStr), In] string FileName);
    }

    /// <summary>
    /// Has the same line-cursor shape as BatchNumbersClass, with SetCurrentLine at DispId 3 and a
    /// void Add at DispId 4.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("A8A658F8-0A8A-4CEF-B5F4-481C3D4652FA")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class BillOfExchangeTransaction_LinesClass : BillOfExchangeTransaction_Lines, IBillOfExchangeTransaction_Lines
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void SetCurrentLine(int LineNum);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void Add();
    }
    /// <summary>
    /// Numbering starts at 1, not 0: batToWarehouse is 1 and batFromWarehouse takes the next value,
    /// 2. A default-initialised field of this type holds 0, which matches no member.
    /// </summary>
    [Guid("1D98DCE1-7804-465F-890E-7F31AC218CC1")]
    public enum BinActionTypeEnum
    {
        batToWarehouse = 1,
        batFromWarehouse
    }

    /// <summary>
    /// XML-only data wrapper with the same five members at DispIds 1 to 5 as the other data
    /// classes, so XML-handling code written for one has the same shape for the others.
    /// </summary>
    [Guid("117F8FD9-3B3D-4248-8561-F94168B912C3")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class BinLocationAttributeClass : BinLocationAttribute, IBinLocationAttribute
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();

        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }
}
