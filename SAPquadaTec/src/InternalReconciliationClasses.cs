/*
 * Declares runtime-callable wrappers for COM classes that handle integration-package parameters
 * and internal reconciliation objects: business partners, open transactions, rows and their
 * collections. Each class is ComImport with ClassInterfaceType.None, so `new` creates the COM
 * object from the class Guid and every extern InternalCall method runs in that object, not in
 * managed code. Single objects share one XML round trip (ToXMLFile, ToXMLString, GetXMLSchema,
 * FromXMLFile, FromXMLString). Collections add Item, Add and enumeration. The service class hands
 * out objects by enum value or from XML, and links Get, Update and GetList through these types.
 */
namespace SAPquadaTec
{
    using System;
    using System.Collections;
    using System.Diagnostics.CodeAnalysis;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Security.Permissions;

    /// <summary>
    /// Guid is the CLSID the runtime uses when this class is created with `new`. An instance can be
    /// used through either implemented interface, and failed COM calls surface as exceptions
    /// carrying the returned HRESULT.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("CF75C44F-7360-4724-A89C-4AB91F616E88"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class IntegrationPackageParamsClass : IIntegrationPackageParams, IntegrationPackageParams
    {
        /// <summary>
        /// The file name crosses as a BSTR, and a null string arrives as a null BSTR. What is
        /// written, and any I/O error, comes from the COM object.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        /// <summary>
        /// The returned BSTR is copied into a managed string and freed by the marshaler, so the
        /// caller owns only the managed copy.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string ToXMLString();
        /// <summary>
        /// Returns a schema as text. FromXMLString and FromXMLFile input can be checked against it
        /// before loading, since both read the XML this object writes.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
        /// <summary>
        /// Loads state from a file in place of the current values. The paired ToXMLFile output,
        /// read back here, gives a save-and-restore path.
        /// </summary>
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }

    /// <summary>
    /// Entry point that produces the data objects used by its other methods. GetDataInterface and
    /// the two XML variants create objects, while Get, Update and GetList exchange them with the
    /// COM side.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), ComImport, Guid("1780E0E9-0C30-4E17-ABC8-BF21FEE53797"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class IntegrationPackagesConfigureServiceClass : IIntegrationPackagesConfigureService, IntegrationPackagesConfigureService
    {
        /// <summary>
        /// The result is typed object and marshaled as IDispatch, so callers must cast it to the
        /// interface that matches the enum value they passed. A wrong cast fails at run time, not
        /// at compile time.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterface([In] IntegrationPackagesConfigureServiceDataInterfaces enumMSDI);
        /// <summary>
        /// Builds the data object from an XML file rather than from an enum value. The caller still
        /// has to cast the IDispatch result.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterfaceFromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
        /// <summary>
        /// Same as the file variant, but parses the XML from the string argument.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterfaceFromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXMLString);
        /// <summary>
        /// Takes a params object and returns a configure object. Because Update accepts the same
        /// configure type, a result from here can be changed and passed straight back.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(10), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern IntegrationPackageConfigure Get([MarshalAs(UnmanagedType.Interface), In] IntegrationPackageParams pIIntegrationPackageParams);
        /// <summary>
        /// Sends a configure object to the COM side. Any rejection comes back as an exception from
        /// the failing HRESULT, not as a return value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(11)]
        public virtual extern void Update([MarshalAs(UnmanagedType.Interface), In] IntegrationPackageConfigure pIIntegrationPackageConfigure);
        /// <summary>
        /// Returns a params collection. Its entries have the same type that Get accepts, so each
        /// one can be fed back to Get.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(12)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IntegrationPackagesParams GetList();
    }

    /// <summary>
    /// Selects what GetDataInterface creates. The members have no explicit values, so they take 0,
    /// 1 and 2 in order. Inserting or reordering a member would change the numbers sent to the COM
    /// side.
    /// </summary>
    [Guid("3968930D-3E71-4259-91F6-2984AE93BC34")]
    public enum IntegrationPackagesConfigureServiceDataInterfaces
    {
        /// <summary>
        /// Value 0, the first implicit enum value.
        /// </summary>
        ipcsIntegrationPackageConfigure,
        ipcsIntegrationPackagesParams,
        ipcsIntegrationPackageParams
    }

    /// <summary>
    /// Collection wrapper. DefaultMember("Item") together with DispId 0 on Item makes Item the
    /// default member for late-bound callers, and implementing IEnumerable lets C# foreach run over
    /// the COM collection.
    /// </summary>
    [DefaultMember("Item"), ComImport, Guid("385E0B7E-4896-47E6-AA4D-AB3F0EA8355C"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class IntegrationPackagesParamsClass : IIntegrationPackagesParams, IntegrationPackagesParams, IEnumerable
    {
        /// <summary>
        /// DispId -4 is the standard COM enumerator slot. The custom marshaler wraps the returned
        /// IEnumVARIANT as an IEnumerator, which is what makes foreach work. TypeLibFunc(1) marks
        /// the member restricted in the type library.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(1), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
        /// <summary>
        /// The index is marshaled as a VARIANT (UnmanagedType.Struct), so any value the COM
        /// collection accepts can be passed. An index out of range fails as a COM error.
        /// </summary>
        [DispId(0), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IntegrationPackageParams Item([MarshalAs(UnmanagedType.Struct), In] object vtIndex);
        /// <summary>
        /// Takes no arguments and returns an IntegrationPackageParams, which the caller fills in
        /// afterwards.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IntegrationPackageParams Add();
        /// <summary>
        /// Writes the whole collection to a file. This collection class has no FromXML methods, so
        /// it cannot be reloaded through this class.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
    }

    /// <summary>
    /// Single-object wrapper with the five-method XML round trip. ToXMLString output fed back to
    /// FromXMLString gives a copy of the object's state.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("1CD2C251-4BFB-4305-A78E-6E02B612F7BE"), ComImport]
    public class InternalReconciliationBPClass : IInternalReconciliationBP, InternalReconciliationBP
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
    }

    /// <summary>
    /// Collection of InternalReconciliationBP objects. It has the same indexer, enumerator and Add
    /// layout as the other collection classes, and also writes XML but does not read it.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), Guid("A04791B1-5389-4196-882A-B3752F1D3592"), DefaultMember("Item"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport]
    public class InternalReconciliationBPsClass : IInternalReconciliationBPs, InternalReconciliationBPs, IEnumerable
    {
        /// <summary>
        /// The custom marshaler turns the COM enumerator into an IEnumerator, so items are fetched
        /// from the COM side one at a time as enumeration moves forward.
        /// </summary>
        [DispId(-4), TypeLibFunc(1), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
        /// <summary>
        /// vtIndex crosses as a VARIANT. The result is marshaled as an interface pointer typed
        /// InternalReconciliationBP.
        /// </summary>
        [DispId(0), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern InternalReconciliationBP Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);
        /// <summary>
        /// Returns a new InternalReconciliationBP for the caller to fill in, with no arguments
        /// passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern InternalReconciliationBP Add();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
    }

    /// <summary>
    /// Wrapper for the reconciliation object, with the same DispIds 1 to 5 for XML output, schema
    /// and input as the other single-object classes.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), Guid("A1A0433D-6834-472F-B512-E600C655968C"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport]
    public class InternalReconciliationClass : IInternalReconciliation, InternalReconciliation
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }

    /// <summary>
    /// Open-transactions object with the shared XML round trip. DispIds are what late-bound
    /// IDispatch callers use, so they must stay as declared.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("7353A2BF-34D9-4468-98EA-E04B9149A162"), ComImport]
    public class InternalReconciliationOpenTransClass : IInternalReconciliationOpenTrans, InternalReconciliationOpenTrans
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }

    /// <summary>
    /// Parameter object for open transactions. FromXMLFile and FromXMLString replace its state from
    /// XML, and the To methods write it back out.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("57463A8C-03BF-43C8-89EC-9F894280D540"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class InternalReconciliationOpenTransParamsClass : IInternalReconciliationOpenTransParams, InternalReconciliationOpenTransParams
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }

    /// <summary>
    /// Single open-transaction row with the shared XML methods. Row objects are returned by the
    /// Rows collection's Item and Add.
    /// </summary>
    [ComImport, Guid("7DF54C7B-278D-4FEA-BD6F-10ADE8E7DECB"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class InternalReconciliationOpenTransRowClass : IInternalReconciliationOpenTransRow, InternalReconciliationOpenTransRow
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }

    /// <summary>
    /// Row collection for open transactions. Item is the default member through DispId 0 and
    /// DefaultMember, and enumeration uses DispId -4.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("490C1DFB-4B16-4C6F-8E92-A0DAF2452DF9"), DefaultMember("Item"), ComImport]
    public class InternalReconciliationOpenTransRowsClass : IInternalReconciliationOpenTransRows, InternalReconciliationOpenTransRows, IEnumerable
    {
        /// <summary>
        /// Restricted enumerator member. The marshaler wraps the COM IEnumVARIANT as an
        /// IEnumerator.
        /// </summary>
        [DispId(-4), MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(1)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
        /// <summary>
        /// Returns the row at the VARIANT index as an InternalReconciliationOpenTransRow interface.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern InternalReconciliationOpenTransRow Item([MarshalAs(UnmanagedType.Struct), In] object vtIndex);
        /// <summary>
        /// Returns a new row from the COM side, with no arguments.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern InternalReconciliationOpenTransRow Add();
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
    }

    /// <summary>
    /// Parameter object for reconciliation, with XML output, schema, and loading from a file or
    /// string.
    /// </summary>
    [Guid("65669C64-D298-4F5B-9162-0BC8674DB531"), ClassInterface(ClassInterfaceType.None), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class InternalReconciliationParamsClass : IInternalReconciliationParams, InternalReconciliationParams
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string ToXMLString();
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }

    /// <summary>
    /// Single reconciliation row wrapper. Like the other single objects it reads and writes its
    /// state only through BSTR-marshaled XML.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), ComImport, Guid("2BDB3F72-97A9-4163-A109-3469052C8884")]
    public class InternalReconciliationRowClass : IInternalReconciliationRow, InternalReconciliationRow
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string ToXMLString();
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        /// <summary>
        /// A null string arrives as a null BSTR. Malformed XML is reported as an exception from the
        /// COM call.
        /// </summary>
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
    }
}
