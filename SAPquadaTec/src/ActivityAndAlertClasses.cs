/*
 * Declares managed wrappers for COM coclasses of a registered server, plus two enums, so managed
 * code can create server objects and call them. Each class is marked ComImport with a CLSID GUID:
 * constructing one with new asks COM to create the matching object. The runtime routes every
 * extern InternalCall method to that object through the interfaces the class lists, and DispId
 * values number the members for late-bound IDispatch callers. Strings cross as BSTRs, object
 * arguments as interface pointers, and enum values as plain integers. The service class links
 * several types by signature: Add and list calls yield params objects, the collection class
 * enumerates them, and GetActivitySubject accepts one back.
 */
namespace SAPquadaTec
{
    /// <summary>
    /// FCanCreate marks the coclass as creatable, so new ActivityStatusClass() performs COM
    /// creation with this GUID. If the server is not registered, that creation throws a
    /// COMException. ClassInterfaceType.None means no class interface is generated; callers reach
    /// the object only through IActivityStatus and ActivityStatus.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("07B255E1-6AF8-4615-BAC4-D258D316BF1B")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class ActivityStatusClass : SAPquadaTec.IActivityStatus, SAPquadaTec.ActivityStatus
    {
        /// <summary>
        /// An extern member with InternalCall has no managed body; the runtime forwards the call to
        /// the COM object. DispId 4 is the number late-bound IDispatch callers use, so it must
        /// match the server's type library. The int result comes back exactly as the server returns
        /// it, and nothing here checks it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern int Add();

        /// <summary>
        /// ActivityID is passed by value as a 32-bit integer, with no range check on this side. A
        /// failure HRESULT from the server surfaces as a COMException, but a plain false result
        /// does not throw, so callers must test the bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000005)]
        public virtual extern bool GetByKey([System.Runtime.InteropServices.InAttribute()] int ActivityID);

        /// <summary>
        /// In plus Out on a ref BSTR means the string is sent to the server and whatever BSTR the
        /// server leaves is copied back. For example, with string f = "a.xml"; SaveXML(ref f); the
        /// variable f afterwards holds the server's value, which may differ from what was passed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000006)]
        public virtual extern void SaveXML(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.OutAttribute()]
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            ref string FileName);

        /// <summary>
        /// Returns the server's int unchanged, as Add does; in this class its DispId 7 comes after
        /// SaveXML's 6.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000007)]
        public virtual extern int Update();

        /// <summary>
        /// The return MarshalAs BStr converts the server's BSTR into a new managed string and frees
        /// the BSTR; a null BSTR becomes null. DispId 0x0a is 10.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x0000000a)]
        public virtual extern string GetAsXML();

        /// <summary>
        /// FileName is an in-only argument, not ref, so unlike SaveXML any change the server makes
        /// to the string is not copied back. DispId 0x0b is 11.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x0000000b)]
        public virtual extern void SaveToFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);

    }

    /// <summary>
    /// Same creatable-coclass pattern as ActivityStatusClass, but every member passes or returns
    /// only strings, with DispIds 1 to 5 in declaration order. Its ActivitySubject interface is the
    /// type that ActivitySubjectServiceClass both takes and returns.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("5EC1D466-8AF5-4140-A2EA-2A73270D0549")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class ActivitySubjectClass : SAPquadaTec.IActivitySubject, SAPquadaTec.ActivitySubject
    {
        /// <summary>
        /// bstrFileName is copied into a BSTR for the call; a null managed string goes across as a
        /// null BSTR, and the server decides what that means.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000001)]
        public virtual extern void ToXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        /// <summary>
        /// Each call is a separate COM call that returns a fresh managed string built from the
        /// server's BSTR; this wrapper stores nothing between calls.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000002)]
        public virtual extern string ToXMLString();

        /// <summary>
        /// Uses the same return marshalling as ToXMLString under DispId 3; the text is whatever the
        /// server produces.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern string GetXMLSchema();

        /// <summary>
        /// With a void result, the only way a failure reaches the caller is a COMException raised
        /// from the server's HRESULT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern void FromXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        /// <summary>
        /// Takes the text itself rather than a path, passed in as a BSTR copy of the managed
        /// string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000005)]
        public virtual extern void FromXMLString([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);

    }

    /// <summary>
    /// Has the same five string members and DispIds 1 to 5 as ActivitySubjectClass, but a different
    /// CLSID. Its ActivitySubjectParams interface is the type AddActivitySubject returns,
    /// GetActivitySubject accepts, and the collection's Item and Add yield.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("F149A5E6-E407-483C-98FB-8CF521C5201A")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class ActivitySubjectParamsClass : SAPquadaTec.IActivitySubjectParams, SAPquadaTec.ActivitySubjectParams
    {
        /// <summary>
        /// Same signature and DispId 1 as ToXMLFile in ActivitySubjectClass; late-bound calls
        /// resolve against whichever object is actually held.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000001)]
        public virtual extern void ToXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        /// <summary>
        /// The returned BSTR is converted to a managed string and freed by the marshaller, so the
        /// caller owns only the managed copy.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000002)]
        public virtual extern string ToXMLString();

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern string GetXMLSchema();

        /// <summary>
        /// A void, in-only call: the wrapper's own state is untouched, since the class declares no
        /// fields.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern void FromXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000005)]
        public virtual extern void FromXMLString([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);

    }

    /// <summary>
    /// Service coclass whose methods pass interface pointers instead of strings. The objects it
    /// returns are wrappers around server-side objects, reached only through the returned interface
    /// or object.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("ED189BD1-BD60-4EB1-B846-4B09DAF82A27")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class ActivitySubjectServiceClass : SAPquadaTec.IActivitySubjectService, SAPquadaTec.ActivitySubjectService
    {
        /// <summary>
        /// enumMSDI crosses as a 32-bit integer; for example, assActivitySubjectParams sends 2. The
        /// result is an IDispatch pointer typed as object, so the caller casts it to the interface
        /// it expects. A cast to an interface the object does not support throws
        /// InvalidCastException.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000001)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterface([System.Runtime.InteropServices.InAttribute()] SAPquadaTec.ActivitySubjectServiceDataInterfaces enumMSDI);

        /// <summary>
        /// Returns the same kind of IDispatch object as GetDataInterface, but the server chooses
        /// the object from the file it reads instead of from an enum value.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000002)]
        public virtual extern object GetDataInterfaceFromXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        /// <summary>
        /// String counterpart of GetDataInterfaceFromXMLFile: the XML text itself goes across as a
        /// BSTR, and an untyped IDispatch object comes back for the caller to cast.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern object GetDataInterfaceFromXMLString([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXMLString);

        /// <summary>
        /// Interface marshalling passes the params object's COM interface pointer in and returns
        /// another typed as ActivitySubject. A null argument is sent as a null pointer, and any
        /// rejection arrives as a COMException.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x0000000a)]
        public virtual extern SAPquadaTec.ActivitySubject GetActivitySubject(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            SAPquadaTec.ActivitySubjectParams pIActivitySubjectParams);

        /// <summary>
        /// Reverses GetActivitySubject's types: an ActivitySubject goes in and an
        /// ActivitySubjectParams comes out, so the result can be passed straight back to
        /// GetActivitySubject.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x0000000b)]
        public virtual extern SAPquadaTec.ActivitySubjectParams AddActivitySubject(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            SAPquadaTec.ActivitySubject pIActivitySubject);

        /// <summary>
        /// Has a void return and only an in argument, so the caller learns of a failure only
        /// through an exception raised from the server's HRESULT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x0000000c)]
        public virtual extern void UpdateActivitySubject(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            SAPquadaTec.ActivitySubject pIActivitySubject);

        /// <summary>
        /// Takes no arguments and returns the collection interface that ActivitySubjectsParamsClass
        /// implements; that collection's Item yields ActivitySubjectParams entries that
        /// GetActivitySubject accepts.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x0000000d)]
        public virtual extern SAPquadaTec.ActivitySubjectsParams GetActivitySubjectList();

        /// <summary>
        /// Returns the same collection type as GetActivitySubjectList, but takes an ActivitySubject
        /// interface pointer as its only input.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x0000000e)]
        public virtual extern SAPquadaTec.ActivitySubjectsParams GetListByTypeCode(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            SAPquadaTec.ActivitySubject pIActivitySubject);

    }

    /// <summary>
    /// The GUID tags the enum in the type library without affecting its values, which cross COM as
    /// 32-bit integers.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("68E8DDC8-4A67-459D-9B85-6408BD54140A")]
    public enum ActivitySubjectServiceDataInterfaces
    {
        /// <summary>
        /// Zero, so default(ActivitySubjectServiceDataInterfaces), and any field of this type left
        /// unset, means assActivitySubject.
        /// </summary>
        assActivitySubject = 0,
        /// <summary>
        /// Values are explicit, so renumbering any member changes the integer the server receives
        /// through GetDataInterface.
        /// </summary>
        assActivitySubjectsParams = 1,
        assActivitySubjectParams = 2,
    }

    /// <summary>
    /// DefaultMember("Item") together with Item's DispId 0 makes Item the default member, so
    /// late-bound callers that index the object directly reach Item. Listing IEnumerable lets C#
    /// foreach over the object through GetEnumerator.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("852F0A5A-310C-40D8-B30D-2764397DAB6A")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Reflection.DefaultMemberAttribute("Item")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class ActivitySubjectsParamsClass : SAPquadaTec.IActivitySubjectsParams, SAPquadaTec.ActivitySubjectsParams, System.Collections.IEnumerable
    {
        /// <summary>
        /// DispId -4 is the standard DISPID_NEWENUM. The custom marshaler wraps the server's
        /// IEnumVARIANT as a managed IEnumerator, so elements arrive as VARIANTs converted to
        /// object. The restricted flag hides the member from type library browsers without stopping
        /// foreach from using it.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// vtIndex is marshalled as a VARIANT (UnmanagedType.Struct), so the boxed type decides
        /// what the server sees: Item(3) sends VT_I4 3 and Item("x") sends VT_BSTR. Which index
        /// kinds and ranges are valid is up to the server, and a rejected index surfaces as a
        /// COMException.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000000)]
        public virtual extern SAPquadaTec.ActivitySubjectParams Item(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
            object vtIndex);

        /// <summary>
        /// Takes no argument and returns an ActivitySubjectParams interface from the server. The
        /// DispIds here continue from 2 after Item's 0, unlike the 1 to 5 run used by the
        /// single-object classes.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000002)]
        public virtual extern SAPquadaTec.ActivitySubjectParams Add();

        /// <summary>
        /// DispIds 3 to 5 here are two higher than the ToXMLFile, ToXMLString and GetXMLSchema
        /// numbers (1 to 3) in ActivitySubjectClass, so late-bound callers cannot reuse numbers
        /// between the two.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern void ToXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern string ToXMLString();

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000005)]
        public virtual extern string GetXMLSchema();

    }

    /// <summary>
    /// Has the same members as ActivityStatusClass but different DispIds: Add 3, Update 4, GetByKey
    /// 6 and SaveXML 7 here, against 4, 7, 5 and 6 there. Only GetAsXML (10) and SaveToFile (11)
    /// share numbers between the two.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("094BA05B-B730-4D86-8BCF-91F788C16057")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class ActivityTypesClass : SAPquadaTec.IActivityTypes, SAPquadaTec.ActivityTypes
    {
        /// <summary>
        /// Returns the server's int unchanged under DispId 3; any meaning of its values is defined
        /// by the server.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern int Add();

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern int Update();

        /// <summary>
        /// lID crosses as a 32-bit value, and any int, including zero or a negative number, is
        /// passed through unchecked.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000006)]
        public virtual extern bool GetByKey([System.Runtime.InteropServices.InAttribute()] int lID);

        /// <summary>
        /// The ref string is copied in and out as a BSTR, so the caller's variable can change after
        /// the call, as in ActivityStatusClass.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000007)]
        public virtual extern void SaveXML(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.OutAttribute()]
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            ref string FileName);

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x0000000a)]
        public virtual extern string GetAsXML();

        /// <summary>
        /// FileName is in-only, so the server cannot change the caller's string. DispId 0x0b is 11.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x0000000b)]
        public virtual extern void SaveToFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);

    }

    /// <summary>
    /// Adds Remove and Close to the Add, Update, GetByKey and SaveXML set, each returning the
    /// server's int unchecked. GetAsXML and SaveToFile sit at DispIds 0x16 and 0x17, which are 22
    /// and 23.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("F68150E3-371A-4D4F-990C-16CDFF1A04FA")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class AdditionalExpensesClass : SAPquadaTec.IAdditionalExpenses, SAPquadaTec.AdditionalExpenses
    {
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000001)]
        public virtual extern int Add();

        /// <summary>
        /// Here SaveXML is DispId 2, not 6 or 7 as in the activity classes, so the numbers are only
        /// valid against this coclass's interfaces.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000002)]
        public virtual extern void SaveXML(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.OutAttribute()]
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            ref string FileName);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern int Update();

        /// <summary>
        /// Takes no argument, so anything it acts on must come from state inside the server object;
        /// this wrapper has no fields of its own.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern int Remove();

        /// <summary>
        /// ExpnsCode is sent as a plain 32-bit integer, and a false result does not throw, so
        /// callers must check the bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000005)]
        public virtual extern bool GetByKey([System.Runtime.InteropServices.InAttribute()] int ExpnsCode);

        /// <summary>
        /// DispId 8 follows GetByKey's 5; like Remove, Close takes no input and returns the
        /// server's int unchecked.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000008)]
        public virtual extern int Close();

        /// <summary>
        /// Converts the returned BSTR to a managed string, with null for a null BSTR; DispId 0x16
        /// is 22.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000016)]
        public virtual extern string GetAsXML();

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000017)]
        public virtual extern void SaveToFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);

    }

    /// <summary>
    /// Creatable coclass with the same five string-only members and DispIds 1 to 5 as
    /// ActivitySubjectClass, differing only in CLSID and interfaces.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("16521FC3-2B92-47B4-89E1-3145EE333649")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class AdminInfoClass : SAPquadaTec.IAdminInfo, SAPquadaTec.AdminInfo
    {
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000001)]
        public virtual extern void ToXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000002)]
        public virtual extern string ToXMLString();

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern string GetXMLSchema();

        /// <summary>
        /// The path is sent as a BSTR; any failure, including one the server raises while handling
        /// the file, reaches the caller as a COMException.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern void FromXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000005)]
        public virtual extern void FromXMLString([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);

    }

    /// <summary>
    /// Another string-only coclass with DispIds 1 to 5; nothing in this file passes it to or
    /// returns it from another method.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("F365A183-398E-46EB-B52C-54318F2DDAEC")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class AdvancedGLAccountParamsClass : SAPquadaTec.IAdvancedGLAccountParams, SAPquadaTec.AdvancedGLAccountParams
    {
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000001)]
        public virtual extern void ToXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000002)]
        public virtual extern string ToXMLString();

        /// <summary>
        /// The schema text is returned as a new managed string on each call; no copy is kept in the
        /// wrapper.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern string GetXMLSchema();

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern void FromXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000005)]
        public virtual extern void FromXMLString([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);

    }

    /// <summary>
    /// Same member set and DispIds as AdvancedGLAccountParamsClass, but a separate CLSID, so each
    /// creates a different server object.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("6FD8999B-6ABB-420E-AC7E-54318F2DDAED")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class AdvancedGLAccountReturnParamsClass : SAPquadaTec.IAdvancedGLAccountReturnParams, SAPquadaTec.AdvancedGLAccountReturnParams
    {
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000001)]
        public virtual extern void ToXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000002)]
        public virtual extern string ToXMLString();

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern string GetXMLSchema();

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern void FromXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        /// <summary>
        /// Sends the text as an in-only BSTR; the caller's string is never changed by the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000005)]
        public virtual extern void FromXMLString([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);

    }

    /// <summary>
    /// String-only coclass with DispIds 1 to 5. Nothing here takes AlertManagementDocumentEnum, so
    /// enum values reach this object only through members of its unshown interfaces.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("B52CCF14-E084-48A9-AE48-2E1B38CAD704")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class AlertManagementClass : SAPquadaTec.IAlertManagement, SAPquadaTec.AlertManagement
    {
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000001)]
        public virtual extern void ToXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        /// <summary>
        /// Returns a fresh managed string per call, converted from and then freeing the server's
        /// BSTR.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000002)]
        public virtual extern string ToXMLString();

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern string GetXMLSchema();

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern void FromXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000005)]
        public virtual extern void FromXMLString([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);

    }

    /// <summary>
    /// Creatable coclass with the same string-only member set and DispIds 1 to 5 as
    /// AlertManagementClass.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("2FA0FB01-DCC0-436C-8677-44654831D6E6")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class AlertManagementDocumentClass : SAPquadaTec.IAlertManagementDocument, SAPquadaTec.AlertManagementDocument
    {
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000001)]
        public virtual extern void ToXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000002)]
        public virtual extern string ToXMLString();

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000003)]
        public virtual extern string GetXMLSchema();

        /// <summary>
        /// With a void, in-only call, failure is reported only through a COMException built from
        /// the server's HRESULT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000004)]
        public virtual extern void FromXMLFile([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x00000005)]
        public virtual extern void FromXMLString([System.Runtime.InteropServices.InAttribute()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);

    }

    /// <summary>
    /// Values run from 0 to 16 and cross COM as 32-bit integers; the GUID only tags the enum in the
    /// type library.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("CB2F391B-3CC9-4379-B747-0D7B331A0E72")]
    public enum AlertManagementDocumentEnum
    {
        /// <summary>
        /// Zero, so default(AlertManagementDocumentEnum), and a field of this type left unset, hold
        /// atd_NOB.
        /// </summary>
        atd_NOB = 0,
        atd_Invoices = 1,
        atd_RevertInvoice = 2,
        atd_DeliveryNotes = 3,
        atd_Returns = 4,
        atd_Orders = 5,
        atd_PurchaseInvoices = 6,
        atd_PurchaseDeliveryNotes = 7,
        atd_PurchaseOrders = 8,
        atd_Quotations = 9,
        atd_IncomingPayments = 10,
        atd_JournalEntries = 11,
        atd_OutgoingPayments = 12,
        atd_ChecksForPayment = 13,
        atd_CorrectionInvoice = 14,
        atd_DownPaymentIncoming = 15,
        /// <summary>
        /// The highest value, 16. C# allows casting any int, such as 17, to this enum, and that raw
        /// number would be sent unchecked.
        /// </summary>
        atd_DownPaymentOutgoing = 16,
    }

}
