namespace SAPquadaTec
{
	using System.Runtime.InteropServices;
	using System;
	using System.Reflection;

	[TypeLibType(((short)(4160)))]
	[Guid("F0667485-9E8E-4A2C-9F5D-2602E4959EFA")]
	[ComImport()]
	public interface IInventoryOpeningBalance
	{
		/// <summary>
		/// Exports the class object to an XML file, under the the specific file name.
		/// When exporting the class object all of its properties are exported.
		/// </summary>
		/// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
		[DispId(1)]
		void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

		/// <summary>
		/// Exports the class object to an XML string. When exporting the class object all ot its properties are exported.
		/// </summary>
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ToXMLString();

		/// <summary>
		/// Returns a string containing the schema of the inventory opening balance class object (XML and XSD format).
		/// </summary>
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetXMLSchema();

		/// <summary>
		/// Updates the class object from an XML file. When updating the class object, all of its properties are updated.
		/// </summary>
		/// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
		[DispId(4)]
		void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

		/// <summary>
		/// Updates the class object from an XML string. When updating the class object, all of ots properties are updated.
		/// </summary>
		/// <param name="bstrXML">An XML string.</param>
		[DispId(5)]
		void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
	}

    [Guid("5532EA94-3B2E-4E7B-BEC5-4390263BC48A")]
    [TypeLibType(((short)(4160)))]
    [ComImport()]
    public interface IInventoryOpeningBalanceBatchNumber
    {
        /// <summary>
        /// Exports the class object to an XML file, under the specified file name.
        /// When you are exporting the class object, all of its properties are exported.
        /// </summary>
        /// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
        [DispId(1)]
        void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        /// <summary>
        /// Exports the class object to an XML string. When exporting the class object, all of it properties are exported.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();

        /// <summary>
        /// Returns a string containing the schema of the Inventory Opening Balance Batch Number class object (XML and XSD format).
        /// </summary>
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();

        /// <summary>
        /// Updates the class object from an XML file. When updating the class object, all of its properties are updated.
        /// </summary>
        /// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
        [DispId(4)]
        void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        /// <summary>
        /// Updates the class object from an XML string. When updating the class object, all of its properties are updated.
        /// </summary>
        /// <param name="bstrXML">An XML string.</param>
        [DispId(5)]
        void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }

    [Guid("5747B2A5-0F97-4D2C-B04D-DF1ECAF7716E")]
    [TypeLibType(((short)(4160)))]
    [ComImport()]
    [DefaultMember("Item")]
    public interface IInventoryOpeningBalanceBatchNumbers : System.Collections.IEnumerable
    {
        [DispId(-4)]
        [TypeLibFunc(((short)(1)))]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Returns a InventoryOpeningBalanceBatchNumber object located at a specified index of a collection.
        /// </summary>
        /// <param name="vtIndex">Contains the position of the Inventory Opening Balance Batch Number object you want to retrieve.</param>
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        InventoryOpeningBalanceBatchNumber Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);

        /// <summary>
        /// Adds a new InventoryOpeningBalanceBatchNumber to a collection.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        InventoryOpeningBalanceBatchNumber Add();

        /// <summary>
        /// Exports a collection of InventoryOpeningBalanceBatchNumber objects to an XML file, under the specified file name.
        /// </summary>
        /// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
        [DispId(3)]
        void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        /// <summary>
        /// Exports the collection of InventoryOpeningBalanceBatchNumber objects to an XML string. When you are exporting the collection, all nodes are exported.
        /// </summary>
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();

        /// <summary>
        /// Returns a string containing the schema of a collection of InventoryOpeningBalanceBatchNumber objects (XML and XSD format).
        /// </summary>
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
    }

    [Guid("DE566B02-3C7D-4D6A-A55A-23EFB6B32368")]
    [TypeLibType(((short)(4160)))]
    [ComImport()]
    public interface IInventoryOpeningBalanceCCDNumber
    {
        /// <summary>
        /// Exports the class object to an XML file, under the specified file name.
        /// When you are exporting the class object, all of its properties are exported.
        /// </summary>
        /// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
        [DispId(1)]
        void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        /// <summary>
        /// Exports the class object to an XML string. When you are exporting the class object, all of its properties are exported.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();

        /// <summary>
        /// Returns a string containing the schema of the Inventory Opening Balance class object (XML and XSD format).
        /// </summary>
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();

        /// <summary>
        /// Updates the class object from an XML file. When updating the class object, all of its properties are updated.
        /// </summary>
        /// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
        [DispId(4)]
        void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        /// <summary>
        /// Updates the class object from an XML string. When updating the class object, all of its properties are updated.
        /// </summary>
        /// <param name="bstrXML">An XML string.</param>
        [DispId(5)]
        void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }

	/// <summary>
	/// Collection of InventoryCountingParams objects. Used by Inventory Counting Service object.
	/// </summary>
	[Guid("89A43B44-0710-4877-9664-CCD8D84C9C41")]
	[TypeLibType(((short)(4160)))]
	[ComImport()]
	[DefaultMember("Item")]
	public interface IInventoryCountingParamsCollection : System.Collections.IEnumerable
	{
		/// <summary>
		/// Gets an object's enumerator.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(((short)(1)))]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();

		/// <summary>
		/// Returns a InventoryCountingParams object located at a specified index of a collection.
		/// </summary>
		/// <param name="vtIndex">Contains the position of the InventoryCountingParams object you want to retrieve.</param>
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
        InventoryCountingParams Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);

		/// <summary>
		/// Adds an InventoryCountingParams object to current collection.
		/// </summary>
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
        InventoryCountingParams Add();

		/// <summary>
		/// Exports the class object to an XML file, under the specified file name.
		/// When you are exporting the class object, all of its properties are exported.
		/// </summary>
		/// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
		[DispId(3)]
		void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

		/// <summary>
		/// Exports the class object to an XML string. When you are exporting the class object, all of its properties are exported.
		/// </summary>
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ToXMLString();

		/// <summary>
		/// Returns a string containing the schema of the InventoryCountingParamsCollection class object (XML and XSD format).
		/// </summary>
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetXMLSchema();
	}

    [Guid("BAE944C2-F4F8-4F93-B325-9632548D7592")]
    [TypeLibType(((short)(4160)))]
    [ComImport()]
    [DefaultMember("Item")]
    public interface IInventoryCountingLines : System.Collections.IEnumerable
    {
        [DispId(-4)]
        [TypeLibFunc(((short)(1)))]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Returns a InventoryCountingLine object located at a specified index of a collection.
        /// </summary>
        /// <param name="vtIndex">Contains the position of the InventoryCountingLine object you want to retrieve.</param>
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        InventoryCountingLine Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);

        /// <summary>
        /// Adds an InventoryCountingLine object to current collection.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        InventoryCountingLine Add();

        /// <summary>
        /// Exports the class object to an XML file, under the specified file name.
        /// When you are exporting the class object, all of its properties are exported.
        /// </summary>
        /// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
        [DispId(3)]
        void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        /// <summary>
        /// Exports the class object to an XML string. When you are exporting the class object, all of its properties are exported.
        /// </summary>
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();

        /// <summary>
        /// Returns a string containing the schema of the InventoryCountingLines class object (XML and XSD format).
        /// </summary>
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();

        /// <summary>
        /// Removes an InventoryCountingLine object from current collection.
        /// </summary>
        [DispId(6)]
        void Remove([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);
    }

    [Guid("A370B416-A5B0-49F4-BA86-507762B92D61")]
    [TypeLibType(((short)(4160)))]
    [ComImport()]
    public interface IInventoryCountingParams
    {
        /// <summary>
        /// Exports the class object to an XML file, under the specified file name.
        /// When you are exporting the class object, all of its properties are exported.
        /// </summary>
        /// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
        [DispId(1)]
        void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        /// <summary>
        /// Exports the class object to an XML string. When you are exporting the class object, all of its properties are exported.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();

        /// <summary>
        /// Returns a string containing the schema of the InventoryCountingParams class object (XML and XSD format).
        /// </summary>
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();

        /// <summary>
        /// Imports an XML file which is used to update a class object. When you are updating the class object, all of its properties are updated.
        /// </summary>
        /// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
        [DispId(4)]
        void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        /// <summary>
        /// Imports an XML string which is used to update a class object. When you are updating the class object, all of its properties are updated.
        /// </summary>
        /// <param name="bstrXML">An XML string.</param>
        [DispId(5)]
        void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
    }

	/// <summary>
	/// Provides the methods for adding, updating, closing and retrieving inventory countings.
	/// </summary>
	[Guid("53610AC2-AD8E-4790-B390-B002765FA893")]
	[TypeLibType(((short)(4160)))]
	[ComImport()]
	public interface IInventoryCountingsService
	{
		/// <summary>
		/// Returns the data interfaces collection of a specified type.
		/// </summary>
		/// <param name="enumMSDI">A member of InventoryCountingsServiceDataInterfaces.</param>
		[DispId(1)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object GetDataInterface([In] InventoryCountingsServiceDataInterfaces enumMSDI);

		/// <summary>
		/// Creates a DataInterfaces object from an XML string which is read from a file.
		/// </summary>
		/// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object GetDataInterfaceFromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

		/// <summary>
		/// Creates a DataInterfaces object from an XML string.
		/// </summary>
		/// <param name="bstrXMLString">A string containing the XML code</param>
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object GetDataInterfaceFromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXMLString);

		/// <summary>
		/// Retrieves an InventoryCounting object. 
		/// </summary>
		/// <param name="pIInventoryCountingParams">Pointer to the InventoryCountingParams object containing the key of the InventoryCounting object you want to retrieve.</param>
		[DispId(10)]
		[return: MarshalAs(UnmanagedType.Interface)]
		InventoryCounting Get([In, MarshalAs(UnmanagedType.Interface)] InventoryCountingParams pIInventoryCountingParams);

		///<summary>
		/// Adds an InventoryCounting object. 
		///</summary>
		///<param name="pIInventoryCounting">Pointer to the new InventoryCounting object you want to add to the database.</param>
		[DispId(11)]
		[return: MarshalAs(UnmanagedType.Interface)]
		InventoryCountingParams Add([In, MarshalAs(UnmanagedType.Interface)] InventoryCounting pIInventoryCounting);

		///<summary>
		/// Updates an InventoryCounting object. 
		///</summary>
		///<param name="pIInventoryCounting">Pointer to the updated InventoryCounting object.</param>
		[DispId(12)]
		void Update([In, MarshalAs(UnmanagedType.Interface)] InventoryCounting pIInventoryCounting);

		///<summary>
		/// Closes an InventoryCounting object. 
		///</summary>
		///<param name="pIInventoryCountingParams">Pointer to the InventoryCountingParams object containing the key of the InventoryCounting object.</param>
		[DispId(13)]
		void Close([In, MarshalAs(UnmanagedType.Interface)] InventoryCountingParams pIInventoryCountingParams);

		///<summary>
		/// Gets a list of InventoryCounting objects. 
		///</summary>
		[DispId(14)]
		[return: MarshalAs(UnmanagedType.Interface)]
		InventoryCountingParamsCollection GetList();
	}

	[Guid("722B65C3-1936-4F71-BA87-5B3AC361BF80")]
	[TypeLibType(((short)(4160)))]
	[ComImport()]
	public interface IInventoryCountingSerialNumber
	{
		/// <summary>
		/// Exports the class object to an XML file, under the specified file name.
		/// When you are exporting the class object, all of its properties are exported.
		/// </summary>
		/// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
		[DispId(1)]
		void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

		/// <summary>
		/// Exports the class object to an XML string. When you are exporting the class object, all of its properties are exported.
		/// </summary>
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ToXMLString();

		/// <summary>
		/// Returns a string containing the schema of the InventoryCountingSerialNumber class object (XML and XSD format).
		/// </summary>
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetXMLSchema();

		/// <summary>
		/// Imports an XML file which is used to update a class object. When you are updating the class object, all of its properties are updated.
		/// </summary>
		/// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
		[DispId(4)]
		void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

		/// <summary>
		/// Imports an XML string which is used to update a class object. When you are updating the class object, all of its properties are updated.
		/// </summary>
		/// <param name="bstrXML">An XML string.</param>
		[DispId(5)]
		void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
	}

    [Guid("3BED641A-F0D3-4072-A747-8122AFD1C522")]
    [TypeLibType(((short)(4160)))]
    [ComImport()]
    [DefaultMember("Item")]
    public interface IInventoryCountingSerialNumbers : System.Collections.IEnumerable
    {
        [DispId(-4)]
        [TypeLibFunc(((short)(1)))]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Returns a InventoryCountingSerialNumber object located at a specified index of a collection.
        /// </summary>
        /// <param name="vtIndex">Contains the position of the InventoryCountingSerialNumber object you want to retrieve.</param>
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        InventoryCountingSerialNumber Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);

        /// <summary>
        /// Adds an InventoryCountingSerialNumber object to current collection.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        InventoryCountingSerialNumber Add();

        /// <summary>
        /// Exports the class object to an XML file, under the specified file name.
        /// When you are exporting the class object, all of its properties are exported.
        /// </summary>
        /// <param name="bstrFileName">A string variable that contains the path to the XML file, along with the file name.</param>
        [DispId(3)]
        void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

        /// <summary>
        /// Exports the class object to an XML string. When you are exporting the class object, all of its properties are exported.
        /// </summary>
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();

        /// <summary>
        /// Returns a string containing the schema of the InventoryCountingSerialNumbers class object (XML and XSD format).
        /// </summary>
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();

        /// <summary>
        /// Removes an InventoryCountingSerialNumber object from current collection.
        /// </summary>
        [DispId(6)]
        void Remove([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);
    }

	[Guid("C9C6EE8B-66E6-4C3E-91ED-49482CF4B903")]
	[TypeLibType(((short)(4160)))]
	[ComImport()]
	public interface IInventoryCycles
	{
		/// <summary>
		/// Exports live XML data to an XML file.
		/// </summary>
		[DispId(1)]
		void SaveToFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);

		/// <summary>
		/// Exports the data as XML and returns the XML to the caller.
		/// </summary>
		[DispId(2)]
		void SaveXML([MarshalAs(UnmanagedType.BStr), In, Out] ref string pbstrFileName);

		/// <summary>
		/// Gets the current instance of IInventoryCycles, as an XML string.
		/// </summary>
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetAsXML();

		/// <summary>
		/// Gets a cycle by its key.
		/// </summary>
		[DispId(6)]
		bool GetByKey([In] int lCode);

		/// <summary>
		/// Adds the current inventory cycle.
		/// </summary>
		[DispId(7)]
		int Add();

		/// <summary>
		/// Updates the current inventory cycle.
		/// </summary>
		[DispId(8)]
		int Update();

		/// <summary>
		/// Removes the current inventory cycle.
		/// </summary>
		[DispId(9)]
		int Remove();
	}
}
