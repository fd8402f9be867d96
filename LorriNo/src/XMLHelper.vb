' Holds a business document as an in-memory XML tree in the export/import layout of the
' SAPquadaTec document API. Callers read and write its header, line, expense, tax, address and
' batch fields by name, and the tree is sent back through that API to add or update the stored
' document. clsDocument owns the single XmlDocument, and each row collection derives from
' clsObjectWithRows and works on its own container node of that tree through a current-row cursor.
' SetProp converts dates and enum values and flags each written node with a relevance attribute;
' the flag is stripped before sending and tells the post-save correction which values the caller
' set. The tree is filled by the constructor, GetByKey or LoadFromXML, each of which rebuilds the
' sub-objects, so collections are used only after that. Add and Update then run a line-type
' precheck and, in two-pass mode, a second send, and a successful Update ends by comparing the
' saved document with the XML and correcting it.
Imports System.web
Imports ObsaTix.Objets
Public Class XMLHelper
    ''' <summary>
    ''' Wraps one document as an XmlDocument and exposes its header fields by property name. The
    ''' header row, the row collections and the batch list are all child nodes of XMLDoc.
    ''' InitSousObjets replaces every sub-object after each load, so references to Lines, Expenses,
    ''' TaxExtension and the others taken before a GetByKey or LoadFromXML call keep pointing to the
    ''' old objects and their old nodes.
    ''' </summary>
    Public Class clsDocument
        Implements IDisposable
        ''' <summary>
        ''' Selects how Add and Update send the XML. In the two-pass mode the first send uses a
        ''' clone from which Clean has removed elements holding only empty text. A second send then
        ''' carries the full XML, so fields emptied on purpose are sent explicitly once the document
        ''' exists.
        ''' </summary>
        Public Enum enXmlSaveMode
            Normal_En1_Passe
            En2_Passe_CorrectionBugSAP_NULL_VIDE
        End Enum
        ''' <summary>
        ''' Defaults to a single send of the full XML with the relevance markers stripped.
        ''' </summary>
        Public Property SaveMode As enXmlSaveMode = enXmlSaveMode.Normal_En1_Passe
        ''' <summary>
        ''' Single tree shared by every sub-object. Row classes create their nodes through this
        ''' document because XmlNode.AppendChild rejects nodes owned by another XmlDocument.
        ''' </summary>
        Protected Friend XMLDoc As New System.Xml.XmlDocument
        ''' <summary>
        ''' Marker attribute set to TRUE on every node written through a SetProp. Nodes coming from
        ''' GetByKey carry no marker, so PropValueIsRelevant can tell values set by the caller apart
        ''' from values loaded from the database. The text OPT1_VALUE_RELEVANT="TRUE" is removed
        ''' before the XML leaves the class.
        ''' </summary>
        Protected Friend Const RelevantAttributeName As String = "OPT1_VALUE_RELEVANT"
        Public DocType As SAPquadaTec.BoObjectTypes
        ''' <summary>
        ''' Header row node, reassigned by InitObjetsFromXML after each load. SetProp, GetProp,
        ''' PropExists and RemoveProp all read and write children of this node.
        ''' </summary>
        Public _DocNodes As System.Xml.XmlNode = Nothing
        Public UserFields As clsEnteteUserFields
        Public Lines As clsDocumentLines
        Public Expenses As clsAdditionalExpenses
        Public TaxExtension As clsTaxExtension
        Public AddressExtension As clsAddressExtension
        Friend Lines_BatchNumbers As clsGlobalBatchNumbers
        ''' <summary>
        ''' Document opened by GetByKey, kept open for Cancel and released by Dispose. Add and
        ''' Update do not use it and work through their own objects.
        ''' </summary>
        Dim oDoc As SAPquadaTec.Documents = Nothing
        ''' <summary>
        ''' Interface type read by reflection in SetProp and GetProp to learn a header property's
        ''' .NET type, which decides whether the value is handled as an enum or a date.
        ''' </summary>
        Dim IDoc As System.Type = GetType(SAPquadaTec.IDocuments)
        ''' <summary>
        ''' DocEntry given to the last successful GetByKey; it is -1 until then. VerifUpdate falls
        ''' back on it when the header row has no DocEntry text.
        ''' </summary>
        Dim _DocEntry As Integer = -1
        ''' <summary>
        ''' Pairs each TaxExtension address property with its AddressExtension counterpart, for
        ''' example StreetS with ShipToStreet. The constructor turns it into the two lookup tables
        ''' below.
        ''' </summary>
        Private Const _strCorrespTaxAdr As String = "StreetS=ShipToStreet, BlockS=ShipToBlock, BuildingS=ShipToBuilding, CityS=ShipToCity, ZipCodeS=ShipToZipCode, StateS=ShipToState, CountryS=ShipToCountry, StreetB=BillToStreet, BlockB=BillToBlock, BuildingB=BillToBuilding, CityB=BillToCity, ZipCodeB=BillToZipCode, StateB=BillToState, CountryB=BillToCountry"
        ''' <summary>
        ''' htCorrespTaxAdr maps TaxExtension names to AddressExtension names, and htCorrespAdrTax
        ''' maps them the other way. The two extension classes use them to mirror each write to the
        ''' partner row.
        ''' </summary>
        Public htCorrespTaxAdr As New Hashtable
        Public htCorrespAdrTax As New Hashtable
        ''' <summary>
        ''' Builds an empty document of the given type. The skeleton puts the numeric type code in
        ''' AdmInfo/Object, which PreCheckBom later turns into a table name. It also adds an empty
        ''' header row so that InitObjetsFromXML finds _DocNodes.
        ''' </summary>
        Public Sub New(ByVal pDocType As SAPquadaTec.BoObjectTypes)
            DocType = pDocType
            LoadFromXMLString("<BOM><BO><AdmInfo><Object>" & CInt(pDocType).ToString & "</Object><Version>2</Version></AdmInfo><Documents><row></row></Documents><Document_Lines></Document_Lines></BO></BOM>")
            ' Splitting on commas and then on '=' turns " StreetS=ShipToStreet" into the keys
            ' StreetS and ShipToStreet once trimmed. ContainsKey skips a repeated name instead of
            ' letting Hashtable.Add throw.
            Dim bufstr As String() = _strCorrespTaxAdr.Split(",")
            For Each s As String In bufstr
                Dim buf As String() = s.Split("=")
                If Not htCorrespTaxAdr.ContainsKey(buf(0).Trim) Then htCorrespTaxAdr.Add(buf(0).Trim, buf(1).Trim)
                If Not htCorrespAdrTax.ContainsKey(buf(1).Trim) Then htCorrespAdrTax.Add(buf(1).Trim, buf(0).Trim)
            Next
        End Sub
        ''' <summary>
        ''' Must run after any replacement of XMLDoc's content: it repoints _DocNodes at the header
        ''' row and rebuilds every sub-object on the new nodes. The constructor, GetByKey,
        ''' LoadFromXMLString and LoadFromXMLFile call it.
        ''' </summary>
        Public Sub InitObjetsFromXML()
            Me._DocNodes = Me.XMLDoc.SelectSingleNode("/BOM/BO/Documents/row")
            'On appelle également des méthodes de sous-objets susceptibles d'être modifiés lorsque l'on fait une simple affectation sur le document principal ( Entete.LineVatFromAddress = SBOCst.SBOYesNo.English ) et ce à titre informatif.
            InitSousObjets()
        End Sub
        ''' <summary>
        ''' Creates missing container nodes before each sub-object is built, because
        ''' clsObjectWithRows resolves its container with SelectSingleNode once, in its constructor.
        ''' The order matters: Lines needs Document_LinesAdditionalExpenses for its Expenses, and
        ''' TaxExtension needs AddressExtension because its constructor builds the partner
        ''' collection.
        ''' </summary>
        Private Sub InitSousObjets()
            'si le document ne contient pas la balise nécessaire à la gestion des champs utilisateurs, on les créées en cours de route (pb pour les inits par objet SBO qui ne les crée pas systématiquement!!).
            '19/02/2015 initialisation des Userfields systématique
            UserFields = New clsEnteteUserFields(Me)
            If XMLDoc.SelectSingleNode("/BOM/BO/DocumentsAdditionalExpenses") Is Nothing Then Me.XMLDoc.SelectSingleNode("/BOM/BO").AppendChild(XMLDoc.CreateNode(Xml.XmlNodeType.Element, "DocumentsAdditionalExpenses", ""))
            Expenses = New clsAdditionalExpenses(Me)
            If Me.XMLDoc.SelectSingleNode("/BOM/BO/Document_LinesAdditionalExpenses") Is Nothing Then Me.XMLDoc.SelectSingleNode("/BOM/BO").AppendChild(XMLDoc.CreateNode(Xml.XmlNodeType.Element, "Document_LinesAdditionalExpenses", ""))
            Lines = New clsDocumentLines(Me)
            If XMLDoc.SelectSingleNode("/BOM/BO/TaxExtension") Is Nothing Then Me.XMLDoc.SelectSingleNode("/BOM/BO").AppendChild(XMLDoc.CreateNode(Xml.XmlNodeType.Element, "TaxExtension", ""))
            If XMLDoc.SelectSingleNode("/BOM/BO/AddressExtension") Is Nothing Then Me.XMLDoc.SelectSingleNode("/BOM/BO").AppendChild(XMLDoc.CreateNode(Xml.XmlNodeType.Element, "AddressExtension", ""))
            TaxExtension = New clsTaxExtension(Me)
            If XMLDoc.SelectSingleNode("/BOM/BO/BatchNumbers") Is Nothing Then Me.XMLDoc.SelectSingleNode("/BOM/BO").AppendChild(XMLDoc.CreateNode(Xml.XmlNodeType.Element, "BatchNumbers", ""))
            ' clsDocumentLines read pDoc.Lines_BatchNumbers in its constructor, when this field
            ' still held Nothing or the batch list of the previous load. For that reason the new
            ' list is handed to Lines explicitly on the next line.
            Lines_BatchNumbers = New clsGlobalBatchNumbers(Me)
            Lines.GlobalBatchNumbers = Lines_BatchNumbers
        End Sub
        ''' <summary>
        ''' Releases only the COM document held for Cancel. The XML tree and the sub-objects stay
        ''' usable, and GetByKey calls this itself before opening another document.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Me.oDoc Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(Me.oDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Me.oDoc)
                Me.oDoc = Nothing
            End If
        End Sub
        ''' <summary>
        ''' Writes one header field as the text of a child of the header row, creating the node on
        ''' first use. The value is first converted: U_ fields with a date column and DateTime
        ''' properties go through SBOTools.Date2Str, and enum properties become the enum member
        ''' name. Whitespace-only values skip every conversion and are stored unchanged. In every
        ''' branch the node ends with only the relevance attribute.
        ''' </summary>
        Public Sub SetProp(ByVal pProperty As String, ByVal pVal As String, Optional ByVal pTranslateEnum As Boolean = True, Optional ByVal pReformatDate As Boolean = True)
            Dim n As System.Xml.XmlNode = Me._DocNodes(pProperty)
            ' Static locals of an instance method live as long as this clsDocument instance. The
            ' metadata recordset, the bridge object and the type cache are therefore built once
            ' per document and reused by later calls.
            Static DateTyp As SAPquadaTec.Recordset = Nothing
            Static SBObob As SAPquadaTec.SBObob = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoBridge)
            Static DocInternalType As Hashtable = Nothing
            Dim ValStr As String = pVal
            If ValStr.Trim <> "" Then
                If pReformatDate AndAlso pProperty.StartsWith("U_") Then
                    If DocInternalType Is Nothing Then DocInternalType = New Hashtable
                    If Not DocInternalType.ContainsKey(pProperty) Then
                        If DateTyp Is Nothing Then
                            DateTyp = DirectCast(SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oRecordSet), SAPquadaTec.Recordset)
                            ' WHERE 1=2 returns no row, only the column list. The query always
                            ' reads OQUT, whatever DocType is, and each U_ field's column type is
                            ' then cached in DocInternalType by name.
                            DateTyp.DoQuery("SELECT * FROM OQUT WHERE 1=2")
                        End If
                        DocInternalType.Add(pProperty, DateTyp.Fields.Item(pProperty).Type)
                    End If
                    If pReformatDate AndAlso CInt(DocInternalType(pProperty)) = SAPquadaTec.BoFieldTypes.db_Date Then
                        ' A date equal to 12/30/1899 or to the default Date value is written as an
                        ' empty string, and any other date through SBOTools.Date2Str. CDate throws
                        ' if the text given for a date column does not parse.
                        If CDate(ValStr) = #12/30/1899# OrElse CDate(ValStr) = Nothing Then
                            ValStr = ""
                        Else
                            ValStr = SBOTools.Date2Str(CDate(ValStr))
                        End If
                    End If
                ElseIf pTranslateEnum AndAlso Not pProperty.StartsWith("U_") AndAlso Me.IDoc.GetProperty(pProperty).PropertyType.Name.EndsWith("Enum") Then
                    ' The interop assembly must resolve as Interop.SAPquadaTec; otherwise the type
                    ' is Nothing and Enum.GetName throws.
                    Dim DocProptey_ValidEnumType As Type = Type.GetType("SAPquadaTec." & IDoc.GetProperty(pProperty).PropertyType.Name & ",Interop.SAPquadaTec", False, True)
                    'ConvertValidValueToEnumValue() présente une limitation lorsque l'entrée est déjà numérique.
                    'avec un setVal le nécessaire est effectuer en amont avant le passage XML, en affectation direct, on s'arrange ici!
                    Try
                        ' ConvertValidValueToEnumValue turns a stored value into the enum's
                        ' number, and Enum.GetName turns that number into the member name written
                        ' to the XML. When the conversion throws, the input is taken as an enum
                        ' number already and logged. It is then named directly through CInt, which
                        ' throws in turn for non-numeric text.
                        ValStr = System.Enum.GetName(DocProptey_ValidEnumType, SBObob.ConvertValidValueToEnumValue(IDoc.GetProperty(pProperty).PropertyType.Name, ValStr))
                    Catch ex As Exception
                        SBOTools.AddLog("XMLHelper.clsDocument.SetProp(" & pProperty & "," & pVal & ") : ConvertValidValueToEnumValue a échoué, on considère que c'est une EnumValue qui a été transmise ; pour de meilleurs performance, systématiquement envoyer la valeur présente en base et non la valeur de la EnumValue. (" & ex.Message & ")", 1)
                        'déjà numérique On convertie en chaine pour XML
                        ValStr = System.Enum.GetName(DocProptey_ValidEnumType, CInt(ValStr))
                    End Try
                ElseIf pReformatDate AndAlso Me.IDoc.GetProperty(pProperty).PropertyType.Name = "DateTime" Then
                    ' Tries the text as is, then wrapped in '#' as a date literal. Text that
                    ' parses in neither form is written as an empty string, as are the 12/30/1899
                    ' and default dates.
                    Dim tmpDate As String = ValStr
                    If Not IsDate(tmpDate) Then
                        tmpDate = "#" & tmpDate & "#" 'avec test sur le contenu au cas ou SURTOUT le # serait fournis et pas la chaine de base : à vérifier avec env us date.
                    End If
                    If IsDate(tmpDate) Then
                        If CDate(tmpDate) = #12/30/1899# OrElse CDate(tmpDate) = Nothing Then
                            ValStr = ""
                        Else
                            ValStr = SBOTools.Date2Str(CDate(tmpDate))
                        End If
                    Else
                        ValStr = ""
                    End If
                End If

            End If
            ' Only the node's text changes when it exists, so its place among the header fields is
            ' kept; a new field is appended after the existing ones.
            If n Is Nothing Then
                n = Me.XMLDoc.CreateNode(Xml.XmlNodeType.Element, pProperty, "")
                n.InnerText = ValStr
                Me._DocNodes.AppendChild(n)
            Else
                n.InnerText = ValStr
            End If
            ' RemoveAll drops any attribute the node already had, so the marker is the only
            ' attribute left.
            n.Attributes.RemoveAll()

            n.Attributes.Append(Me.XMLDoc.CreateAttribute(clsDocument.RelevantAttributeName))
            n.Attributes(clsDocument.RelevantAttributeName).Value = "TRUE"
        End Sub
        ''' <summary>
        ''' True only for a node written through SetProp since the last load; a missing node, or one
        ''' without the TRUE marker, gives False. CorrigeDoc relies on this to compare only the
        ''' header discount the caller set.
        ''' </summary>
        Public Function PropValueIsRelevant(ByVal pProperty As String) As Boolean

            Dim n As System.Xml.XmlNode = Me._DocNodes(pProperty)
            If n Is Nothing Then Return False
            If n.Attributes(clsDocument.RelevantAttributeName) Is Nothing OrElse n.Attributes(clsDocument.RelevantAttributeName).Value <> "TRUE" Then Return False
            Return True
        End Function
        ''' <summary>
        ''' With pTranslateEnum False, the stored enum member name, such as tYES, is returned
        ''' unchanged instead of its number.
        ''' </summary>
        Public Function GetProp(ByVal pProperty As String, Optional ByVal pTranslateEnum As Boolean = True) As String
            Dim n As System.Xml.XmlNode = Me._DocNodes(pProperty)
            If n Is Nothing Then
                GetProp = ""
            Else
                ' InnerText is already XML-decoded, so it is returned as stored, as row-level
                ' GetProp does.
                GetProp = n.InnerText
            End If
            ' Enum.Parse returns an enum value that is converted to String on assignment, so the
            ' numeric value is returned as text. For example, a node holding tYES yields "1". A
            ' missing or empty enum node returns an empty string.
            If pTranslateEnum AndAlso GetProp <> "" AndAlso Not pProperty.StartsWith("U_") AndAlso Me.IDoc.GetProperty(pProperty).PropertyType.Name.EndsWith("Enum") Then
                'convertion des champs enum directement par la plateforme VB.net. attention à ce qu'il n'y ai pas des soucis lors des décalages de version. "EXCEPTION D'EXECUTION LA NUIT"
                Dim DocProptey_ValidEnumType As Type = Type.GetType("SAPquadaTec." & IDoc.GetProperty(pProperty).PropertyType.Name & ",Interop.SAPquadaTec", False, True)

                GetProp = System.Enum.Parse(DocProptey_ValidEnumType, GetProp)

            End If


        End Function
        Public Function PropExists(ByVal pProperty As String) As Boolean
            If Me._DocNodes(pProperty) Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Removing the node, rather than emptying it, keeps the field out of both passes of Add
        ''' and Update.
        ''' </summary>
        Public Sub RemoveProp(ByVal pProperty As String)
            If Me.PropExists(pProperty) Then Me._DocNodes.RemoveChild(Me._DocNodes(pProperty))
        End Sub
        ''' <summary>
        ''' Returns the whole tree as XML with the marker text removed, passed through
        ''' StrCleanInnerXML. Add, Update and GetAsXML use it as the full XML, empty elements
        ''' included.
        ''' </summary>
        Public Overrides Function ToString() As String
            ToString = StrCleanInnerXML(Me.XMLDoc.InnerXml.Replace(clsDocument.RelevantAttributeName & "=""TRUE""", ""), False)
            Exit Function
        End Function
        ''' <summary>
        ''' True when the current TaxExtension row holds any of the fourteen address fields. When no
        ''' row is current, PropExists moves to row 0; on an empty collection this adds an empty
        ''' TaxExtension row and a matching AddressExtension row.
        ''' </summary>
        Private Function UseRDR12() As Boolean
            Dim buf As String() = "StreetS, BlockS, BuildingS, CityS, ZipCodeS, StateS, CountryS, StreetB, BlockB, BuildingB, CityB, ZipCodeB, StateB, CountryB".Replace(" ", "").Split(",")
            UseRDR12 = False
            For Each s As String In buf
                If Me.TaxExtension.PropExists(s) Then UseRDR12 = True : Exit For
            Next

        End Function
        ''' <summary>
        ''' VB passes a property argument ByRef by copying its value in and writing the variable
        ''' back into the property after the call. Assigning DocTaxProp here therefore sets the COM
        ''' property. The comparison is late bound between the property value and the string; True
        ''' reports that a change was made.
        ''' </summary>
        Private Function CheckAndUpdateTaxExtensionField(ByRef DocTaxProp As Object, ByVal Val As String) As Boolean
            If DocTaxProp <> Val Then DocTaxProp = Val : Return True
            Return False
        End Function
        ''' <summary>
        ''' Runs after a successful Update. It reopens the saved document and compares it with the
        ''' XML that was sent. When the address fields, line quantities or CorrigeDoc's price fields
        ''' differ, it writes the XML values back and updates once more. A failure of that extra
        ''' update throws even though the first save is already done.
        ''' </summary>
        Private Sub VerifUpdate()
            Dim Upd As Boolean = False
            Dim DE As String = GetProp("DocEntry", True)
            ' The header DocEntry text wins; _DocEntry from GetByKey is used only when that text
            ' is missing or blank.
            Dim DocKey As Integer = IIf(DE.Trim <> "", xVal(DE), Me._DocEntry)
            Dim BrowseDoc As SAPquadaTec.Documents = SBOTools.SBOcomp.GetBusinessObject(Me.DocType)
            BrowseDoc.GetByKey(DocKey)
            With BrowseDoc
                ' Only street, block, city, zip code, state and country of each address are
                ' compared, and only when UseRDR12 finds an address field in the XML. An empty XML
                ' value overwrites a filled stored one.
                If UseRDR12() Then
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.StreetS, Me.TaxExtension.GetProp("StreetS"))
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.BlockS, Me.TaxExtension.GetProp("BlockS"))
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.CityS, Me.TaxExtension.GetProp("CityS"))
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.ZipCodeS, Me.TaxExtension.GetProp("ZipCodeS"))
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.StateS, Me.TaxExtension.GetProp("StateS"))
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.CountryS, Me.TaxExtension.GetProp("CountryS"))

                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.StreetB, Me.TaxExtension.GetProp("StreetB"))
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.BlockB, Me.TaxExtension.GetProp("BlockB"))
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.CityB, Me.TaxExtension.GetProp("CityB"))
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.ZipCodeB, Me.TaxExtension.GetProp("ZipCodeB"))
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.StateB, Me.TaxExtension.GetProp("StateB"))
                    Upd = Upd Or CheckAndUpdateTaxExtensionField(.TaxExtension.CountryB, Me.TaxExtension.GetProp("CountryB"))
                End If
                ' Lines are matched by position, line i of the stored document against row i of
                ' the XML, not by LineNum. A quantity difference copies the XML quantity onto the
                ' stored line.
                With .Lines
                    For i = 0 To .Count - 1
                        .SetCurrentLine(i)
                        Me.Lines.SetCurrentLine(i)
                        If .Quantity <> xVal(Me.Lines.GetProp("Quantity")) Then .Quantity = xVal(Me.Lines.GetProp("Quantity")) : Upd = True
                    Next
                End With
                If CorrigeDoc(BrowseDoc) Then Upd = True
                If Upd Then
                    SBOTools.AddLog(My.Application.Info.ProductName & " : SBOTools : XMLHelper.clsDocument : VerifUpdate : Adresses ou quantités incorrectes. Correction automatique.", 2)

                    ' Any non-zero result means the correction failed. The COM object is released
                    ' here before throwing, since the exception skips the release at the end of
                    ' the method.
                    If .Update <> 0 Then
                        Dim ErrDesc As String = SBOTools.SBOcomp.GetLastErrorDescription
                        If System.Runtime.InteropServices.Marshal.IsComObject(BrowseDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(BrowseDoc)
                        Throw New Exception("Document enregistré, mais adresses ou quantités incorrectes et la correction automatique a échouée !" & vbCrLf &
                                            "Veuillez corriger manuellement l'adresse dans SAP Business One." & vbCrLf & vbCrLf &
                                            "Détail=" & ErrDesc)
                    End If
                End If
            End With

            If System.Runtime.InteropServices.Marshal.IsComObject(BrowseDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(BrowseDoc)
        End Sub

        ''' <summary>
        ''' Returns True when it changed a price field, the weight or the header discount of pDoc.
        ''' Only lines whose U_IXVINOR_BDT_TYPE is std or alt are examined, and only values the
        ''' caller set are compared. On a mismatch, the line's LineTotal, DiscountPercent, UnitPrice
        ''' and Price are recomputed together from the provided values so that they stay consistent.
        ''' </summary>
        Private Function CorrigeDoc(ByRef pDoc As SAPquadaTec.Documents)
            Dim correction As Boolean = False
            Dim IsUnderKit As Boolean = False


            With pDoc.Lines
                For i As Integer = 0 To .Count - 1
                    .SetCurrentLine(i)
                    ' Every line must carry the U_IXVINOR_BDT_TYPE user field; Item throws
                    ' otherwise. Lines whose value is neither "std" nor "alt" are never corrected
                    ' and do not touch IsUnderKit.
                    Dim BDTType As String = .UserFields.Fields.Item("U_IXVINOR_BDT_TYPE").Value
                    Dim Ttype As SAPquadaTec.BoItemTreeTypes = .TreeType
                    If BDTType = "std" OrElse BDTType = "alt" Then

                        ' IsUnderKit carries from line to line. A sales-tree line sets it True
                        ' when the query returns 1, meaning OADM has TreePricOn = 'N' and no OITT
                        ' row for the item has HideComp = 'Y', and False otherwise. Ingredient
                        ' lines keep the value of the tree line above them, and any other std or
                        ' alt line clears it.
                        If Ttype = SAPquadaTec.BoItemTreeTypes.iSalesTree AndAlso SBOTools.GetSelect("SELECT 1 FROM OADM WHERE ""TreePricOn""= 'N' AND NOT EXISTS(SELECT 1 FROM OITT WHERE ""HideComp"" = 'Y' AND ""Code"" = '" & StrClean(.ItemCode, False) & "')") = "1" Then
                            IsUnderKit = True
                        ElseIf Ttype <> SAPquadaTec.BoItemTreeTypes.iIngredient Then
                            IsUnderKit = False
                        End If
                        If Ttype = SAPquadaTec.BoItemTreeTypes.iSalesTree AndAlso IsUnderKit Then
                            Continue For
                        ElseIf Ttype = SAPquadaTec.BoItemTreeTypes.iIngredient AndAlso Not IsUnderKit Then
                            Continue For
                        Else
                            ' Positions the XML lines on the same index as pDoc's line, so row i
                            ' of the XML is taken as line i of the stored document.
                            Me.Lines.SetCurrentLine(i)
                            Dim DocLineTotalStr As String = ""
                            If Me.Lines.PropValueIsRelevant("LineTotal") Then DocLineTotalStr = Me.Lines.GetProp("LineTotal")
                            Dim DocDiscountPercentStr As String = ""
                            If Me.Lines.PropValueIsRelevant("DiscountPercent") Then DocDiscountPercentStr = Me.Lines.GetProp("DiscountPercent")
                            Dim DocUnitPriceStr As String = ""
                            If Me.Lines.PropValueIsRelevant("UnitPrice") Then DocUnitPriceStr = Me.Lines.GetProp("UnitPrice")
                            Dim DocPriceStr As String = ""
                            If Me.Lines.PropValueIsRelevant("Price") Then DocPriceStr = Me.Lines.GetProp("Price")
                            ' A correction starts only if at least one provided value differs from
                            ' the stored line. Values the caller did not set stay blank and are
                            ' ignored in this test.
                            If (DocLineTotalStr <> "" AndAlso xVal(DocLineTotalStr) <> .LineTotal) _
                                OrElse (DocDiscountPercentStr <> "" AndAlso xVal(DocDiscountPercentStr) <> .DiscountPercent) _
                                OrElse (DocUnitPriceStr <> "" AndAlso xVal(DocUnitPriceStr) <> .UnitPrice) _
                                OrElse (DocPriceStr <> "" AndAlso xVal(DocPriceStr) <> .Price) Then
                                ' The text must be exactly 0. A value such as 0.0 goes to the
                                ' general branch below, which with a zero discount gives the same
                                ' numbers.
                                If DocDiscountPercentStr = "0" Then
                                    If DocLineTotalStr <> "" Then
                                        '01/10/2013 Dans ce cas on calcule Prix unitaire et Prix
                                        .LineTotal = xVal(DocLineTotalStr)
                                        .DiscountPercent = 0
                                        ' For example, LineTotal 100 and Quantity 4 give UnitPrice
                                        ' 25 and Price 25.
                                        .UnitPrice = .LineTotal / .Quantity
                                        .Price = .UnitPrice
                                    Else
                                        If DocUnitPriceStr <> "" Then
                                            .UnitPrice = xVal(DocUnitPriceStr)
                                            .Price = xVal(DocUnitPriceStr)
                                        ElseIf DocPriceStr <> "" Then
                                            .Price = xVal(DocPriceStr)
                                            .UnitPrice = xVal(DocPriceStr)
                                        End If
                                        .DiscountPercent = 0
                                        ' A provided price is copied to both fields. With neither
                                        ' provided, the stored UnitPrice stays, and LineTotal is
                                        ' that price times the quantity, for example 12.5 × 4 =
                                        ' 50.
                                        .LineTotal = .UnitPrice * .Quantity
                                    End If


                                Else
                                    If DocLineTotalStr <> "" Then
                                        .LineTotal = xVal(DocLineTotalStr)
                                        If DocDiscountPercentStr <> "" Then .DiscountPercent = xVal(DocDiscountPercentStr)
                                        ' Price is the net price after discount. For example,
                                        ' LineTotal 90, Quantity 2 and 10 % give Price 45 and
                                        ' UnitPrice 45 / 0.9 = 50. With a 100 % discount the
                                        ' UnitPrice is kept.
                                        .Price = .LineTotal / .Quantity
                                        If DocUnitPriceStr = "" Then
                                            If .DiscountPercent <> 100 Then .UnitPrice = .LineTotal / .Quantity / (1 - .DiscountPercent / 100)
                                        Else
                                            .UnitPrice = xVal(DocUnitPriceStr)
                                            ' A provided UnitPrice takes precedence, and the
                                            ' discount is derived from it, replacing any discount
                                            ' given. For example, LineTotal 90, Quantity 2 and
                                            ' UnitPrice 50 give 45 / 50 = 0.9, so DiscountPercent
                                            ' 10.
                                            .DiscountPercent = (1 - (.LineTotal / .Quantity) / .UnitPrice) * 100

                                        End If
                                    Else
                                        If DocDiscountPercentStr <> "" Then .DiscountPercent = xVal(DocDiscountPercentStr)
                                        If DocUnitPriceStr <> "" Then
                                            .UnitPrice = xVal(DocUnitPriceStr)
                                            ' Without a LineTotal, the net price follows from the
                                            ' gross price and the discount: UnitPrice 50 with 10 %
                                            ' gives Price 45, and with Quantity 2, LineTotal
                                            ' becomes 90. From Price 45 the reverse gives
                                            ' UnitPrice 45 / 0.9 = 50. With neither price
                                            ' provided, the stored Price is used.
                                            .Price = .UnitPrice * (1 - .DiscountPercent / 100)
                                        ElseIf DocPriceStr <> "" Then
                                            .Price = xVal(DocPriceStr)
                                            .UnitPrice = .Price / (1 - .DiscountPercent / 100)
                                        End If
                                        .LineTotal = .Price * .Quantity
                                    End If
                                End If

                                correction = True

                            End If
                            ' Weight1 is checked on every std or alt line that was not skipped,
                            ' whether or not a price was corrected.
                            If Me.Lines.PropValueIsRelevant("Weight1") Then
                                Dim DocWeight1Str As String = Lines.GetProp("Weight1")
                                If DocWeight1Str <> "" AndAlso .Weight1 <> xVal(DocWeight1Str) Then .Weight1 = xVal(DocWeight1Str) : correction = True
                            End If
                        End If
                    End If
                Next
            End With
            ' The header discount is compared last and uses the header-level relevance marker.
            If Me.PropValueIsRelevant("DiscountPercent") AndAlso pDoc.DiscountPercent <> xVal(Me.GetProp("DiscountPercent", True)) Then pDoc.DiscountPercent = xVal(Me.GetProp("DiscountPercent", True)) : correction = True

            Return correction
        End Function

#Region "Entete Specifics"
        ''' <Header>
        ''' <summary>Propriété 'Series' du document sous son format de stockage base de données.</summary>
        ''' <remarks></remarks>
        ''' </Header>
        Public Property Series() As Integer
            Get
                Return CInt(xVal(Me.GetProp("Series")))
            End Get
            Set(ByVal value As Integer)
                ' Str puts a leading space before a non-negative number, so 5 is stored as " 5";
                ' the getter reads the text back through xVal.
                Me.SetProp("Series", Str(value))
            End Set
        End Property
        ''' <Header>
        ''' <summary>Propriété 'SeriesString' du document sous son format utilisateur.</summary>
        ''' <remarks></remarks>
        ''' </Header>
        Public Property SeriesString() As String
            Get
                Return Me.GetProp("SeriesString")
            End Get
            Set(ByVal value As String)
                Me.SetProp("SeriesString", value)
            End Set
        End Property
        ''' <Header>
        ''' <summary>Propriété 'AttachmentEntry' du document.</summary>
        ''' <remarks></remarks>
        ''' </Header>
        Public Property AttachmentEntry() As Integer
            Get
                Return CInt(xVal(Me.GetProp("AttachmentEntry")))
            End Get
            Set(ByVal value As Integer)
                Me.SetProp("AttachmentEntry", Str(value))
            End Set
        End Property
        ''' <Header>
        ''' <summary>Propriété 'Code Objet' de la classe du document, renseigné lors de sa création et remontée à l'utilisateur en tant que couple Entier/Texte, par exemple "13" 'facture' ou encore "15","livraison".</summary>
        ''' <remarks></remarks>
        ''' </Header>
        Public Property DocObjectCode() As Integer
            Get
                Return Me.DocType
            End Get
            Set(ByVal value As Integer)
                ' Keeps DocType and AdmInfo/Object in step. Add, Update and VerifUpdate create API
                ' objects from DocType, while PreCheckBom derives the table name from the Object
                ' node.
                Me.DocType = value
                Me.XMLDoc.SelectSingleNode("/BOM/BO/AdmInfo/Object").InnerText = value.ToString
            End Set
        End Property

#End Region
        ''' <Header>
        ''' <summary>Ouverture du document par son Code SBO, résultante pouvant être utilisée par l'appelant : True signifie le succès de l'opération.</summary>
        ''' <remarks></remarks>
        ''' </Header>
        Public Function GetByKey(ByVal pDocEntry As Integer) As Boolean

            ' Releases any previously opened document, then opens the one with this key. On
            ' success, the exported XML replaces all content and set values in XMLDoc, and the
            ' sub-objects are rebuilt. On failure, the object is released and XMLDoc keeps its
            ' former content.
            Me.Dispose()
            oDoc = SBOTools.SBOcomp.GetBusinessObject(Me.DocType)
            GetByKey = oDoc.GetByKey(pDocEntry)
            If GetByKey Then
                'Injection du contenu du document original GéreXML.
                Dim valBackup As SAPquadaTec.BoXmlExportTypes = SBOTools.SBOcomp.XmlExportType
                ' The export type is switched only for GetAsXML and restored afterwards.
                ' XMLAsString stays True, which also makes later LoadFromXML calls treat their
                ' argument as an XML string.
                SBOTools.SBOcomp.XmlExportType = SAPquadaTec.BoXmlExportTypes.xet_ExportImportMode
                SBOTools.SBOcomp.XMLAsString = True
                Me.XMLDoc.LoadXml(StrCleanInnerXML(oDoc.GetAsXML, False))
                SBOTools.SBOcomp.XmlExportType = valBackup
                Me._DocEntry = pDocEntry
                InitObjetsFromXML()
            Else
                Me.Dispose()
            End If

        End Function
        ''' <Header>
        ''' <summary>Annulation du document ouvert par GetByKey.</summary>
        ''' <remarks></remarks>
        ''' </Header>
        Public Function Cancel() As Integer
            ' Returns -1 when no document was opened by GetByKey; otherwise it returns the result
            ' of the API's Cancel on that document.
            If Me.oDoc Is Nothing Then Return -1 : Exit Function
            Cancel = Me.oDoc.Cancel
        End Function
        ''' <summary>
        ''' Creates a new document from the XML and returns the API's result code, with 0 as
        ''' success. PreCheck runs first unless bypassed, and its message is thrown. The first
        ''' attempt goes through Browser.ReadXml and Add; one fallback through
        ''' GetBusinessObjectFromXML is tried when the error text is empty or contains Erreur
        ''' interne. Unlike Update, no VerifUpdate follows.
        ''' </summary>
        Public Function Add(Optional ByVal pByPassPrecheck As Boolean = False) As Integer
            'VA poser souci car on a deux Documents (oDoc et NewDoc) qui peuvent être ouvert en édition avec une même racine GéreXML (oDoc récupéré d'un get bykey valide, NewDoc en new Create) et qui dans le cas ou le même GéreXML actif doit être saisie deux fois, va poser soucis ; "bug géré par la conception d'ID, la manipulation rébarbative de NewID sur les objets et la fermeture via .Dispose."
            Dim pDoc As String = Nothing
            If Not pByPassPrecheck Then
                pDoc = Me.PreCheck
                If pDoc <> "" Then Throw New Exception(pDoc)
            End If
            SBOTools.SBOcomp.XmlExportType = SAPquadaTec.BoXmlExportTypes.xet_ExportImportMode
            Dim NewDoc As SAPquadaTec.Documents = SBOTools.SBOcomp.GetBusinessObject(Me.DocType)
            SBOTools.SBOcomp.XMLAsString = True
            ' Clean works on a clone, so the empty nodes removed for the first pass stay in XMLDoc
            ' for the second pass and for later calls.
            Dim tmpDoc As Xml.XmlDocument = Me.XMLDoc.Clone
            If Me.SaveMode = enXmlSaveMode.En2_Passe_CorrectionBugSAP_NULL_VIDE Then Me.Clean(tmpDoc.DocumentElement)
            pDoc = StrCleanInnerXMLForDIAPI(tmpDoc.InnerXml.Replace(clsDocument.RelevantAttributeName & "=""TRUE""", ""))

            NewDoc.Browser.ReadXml(pDoc, 0)
            Dim tmpVal As Integer = NewDoc.Add
            '*** pour le versant YellowIsOut, pour l'instant on conserve la version avec Browser.ReadXML et un traitement d'erreur de l'enregistrement basé sur la réponse de GetLastErrorDescription (="" peut être considéré comme l'absence d'erreur) ; le cas ou erreur: une tentative de saisie avec GetBusinessObjectFromXML sera réalisée.
            If tmpVal <> 0 Then
                ' Any other error text is kept as the final result and only logged below.
                If SBOTools.SBOcomp.GetLastErrorDescription = "" OrElse SBOTools.SBOcomp.GetLastErrorDescription.Contains("Erreur interne") Then
                    SBOTools.AddLog(My.Application.Info.ProductName & " : XMLHelper.clsDocument.Add : Echec d'enregistrement avec NewDoc.Browser.ReadXml+Add sans message d'erreur en retour. -> Tentative avec GetBusinessObjectFromXML", 2)
                    SBOTools.SBOcomp.XMLAsString = True

                    If System.Runtime.InteropServices.Marshal.IsComObject(NewDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(NewDoc)
                    ' The fallback sends Me.ToString, the full XML with its empty elements, even
                    ' in two-pass mode; the cleaned clone is not reused here.
                    NewDoc = SBOTools.SBOcomp.GetBusinessObjectFromXML(StrCleanInnerXMLForDIAPI(Me.ToString), 0)

                    tmpVal = NewDoc.Add
                End If
            End If
            If tmpVal <> 0 Then SBOTools.AddLog(My.Application.Info.ProductName & " : XMLHelper.clsDocument.Add failed : " & SBOTools.SBOcomp.GetLastErrorDescription, 1)
            ' Second pass: after a successful Add, the new document is reopened from
            ' GetNewObjectKey, the full XML is read over it and Update is called. Fields left
            ' empty in the XML are thereby emptied in the stored document, and tmpVal then holds
            ' the Update result.
            If Me.SaveMode = enXmlSaveMode.En2_Passe_CorrectionBugSAP_NULL_VIDE _
                AndAlso tmpVal = 0 _
                AndAlso NewDoc.GetByKey(SBOTools.SBOcomp.GetNewObjectKey) Then _
                    NewDoc.Browser.ReadXml(StrCleanInnerXMLForDIAPI(Me.ToString), 0) : tmpVal = NewDoc.Update : If tmpVal <> 0 Then SBOTools.AddLog(My.Application.Info.ProductName & " : XMLHelper.clsDocument.Update failed : " & SBOTools.SBOcomp.GetLastErrorDescription, 1)
            If System.Runtime.InteropServices.Marshal.IsComObject(NewDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(NewDoc)
            Return tmpVal
        End Function
        ''' <summary>
        ''' Names of elements that Clean keeps even when their text is empty. It is filled on first
        ''' read with ShipToCode, used both as key and as item of the Collection so that Contains
        ''' can test a name.
        ''' </summary>
        Private _colCleanException As New Microsoft.VisualBasic.Collection
        Private ReadOnly Property colCleanException() As Collection
            Get
                If _colCleanException.Count = 0 Then
                    _colCleanException.Add("ShipToCode", "ShipToCode")
                End If
                Return _colCleanException
            End Get
        End Property
        ''' <summary>
        ''' Removes, at any depth, each element whose only child is a text node with empty text,
        ''' which is what setting InnerText to an empty string produces. An element with no child at
        ''' all, such as one parsed from &lt;Foo/&gt;, is recursed into and kept.
        ''' </summary>
        Private Sub Clean(ByRef Node As Xml.XmlNode)
NewPass:
            For Each n As Xml.XmlNode In Node.ChildNodes
                If n.ChildNodes.Count = 1 AndAlso n.FirstChild.NodeType = Xml.XmlNodeType.Text Then
                    If colCleanException.Contains(n.Name) OrElse n.InnerText <> "" Then
                        Continue For
                    Else
                        Node.RemoveChild(n)
                        ' After a removal the scan restarts from the first child instead of
                        ' continuing the For Each over a changed child list. Kept elements are
                        ' visited again, which takes time but changes nothing.
                        GoTo NewPass
                    End If
                Else
                    Clean(n)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Returns an empty string when the document passes the checks, otherwise one message line
        ''' per invalid line. Add and Update throw that text unless told to bypass it.
        ''' </summary>
        Public Function PreCheck() As String
            PreCheck = Me.PreCheckBom()
        End Function
        Private Function PreCheckBom() As String
            Dim tmp As String = ""

            ' The header table name comes from the type code in AdmInfo/Object, and the query
            ' below reads the line table as that name with 1 appended.
            Dim TableHeader As String = SBOTools.DI.Documents.ObjectTypeToTableName(CInt(Me.XMLDoc.SelectSingleNode("/BOM/BO/AdmInfo/Object").InnerText))

            Dim DE As String = ""
            If Me.XMLDoc.SelectSingleNode("/BOM/BO/Documents/row/DocEntry") IsNot Nothing Then DE = Me.XMLDoc.SelectSingleNode("/BOM/BO/Documents/row/DocEntry").InnerText

            Dim oldLines As New Generic.Dictionary(Of Integer, String)

            ' For an existing document, with DocEntry present, the stored lines are read as
            ' LineNum to ItemCode, so a line whose item has not changed is not checked again. CInt
            ' throws if DocEntry is not numeric.
            If DE <> "" Then
                Using di As New SBOTools.DI.BusinessObjectManager(Nothing)
                    Dim sq As SAPquadaTec.Recordset = di.GetBusinessObject(SAPquadaTec.BoObjectTypes.oRecordSet)
                    sq.DoQuery("SELECT ""LineNum"", ""ItemCode"" from " & TableHeader & "1 where ""DocEntry""=" & CInt(DE).ToString)
                    While Not sq.EoF
                        oldLines.Add(CInt(sq.Fields.Item(0).Value), CStr(sq.Fields.Item(1).Value))
                        sq.MoveNext()
                    End While
                End Using
            End If

            For Each n As Xml.XmlNode In Me.XMLDoc.SelectNodes("/BOM/BO/Document_Lines/row")
                Dim Test As Boolean = True
                Dim FC As Xml.XmlNode = n.SelectSingleNode("./ItemCode")
                Dim FT As Xml.XmlNode = n.SelectSingleNode("./TreeType")
                Dim FL As Xml.XmlNode = n.SelectSingleNode("./LineNum")
                Dim treeT As String = ""
                Dim lineNum As Integer = -1
                Dim code As String = ""
                ' treeT receives the ItemCode text and code receives the TreeType text. lineNum
                ' stays -1 when the row has no LineNum node.
                If FC IsNot Nothing Then treeT = FC.InnerText
                If FT IsNot Nothing Then code = FT.InnerText
                If FL IsNot Nothing Then lineNum = CInt(FL.InnerText)
                ' TreeType is accepted as its letter or its enum name and reduced to T, S or I.
                ' Any other non-empty value becomes N, and a line without TreeType is not checked.
                Select Case code
                    Case ""
                        Test = False
                    Case "T", "iTemplateTree"
                        code = "T"
                    Case "S", "iSalesTree"
                        code = "S"
                    Case "I", "iIngredient"
                        code = "I"
                    Case Else
                        code = "N"
                End Select

                ' Only new lines and lines whose item changed are checked; ingredient lines,
                ' template lines and lines without an item are left out.
                If Test AndAlso (Not oldLines.ContainsKey(lineNum) OrElse oldLines(lineNum) <> treeT) Then 'Si c'est le même article, on ne change pas son type de nomenclature
                    If treeT <> "" AndAlso code <> "I" AndAlso code <> "T" Then 'Si article est null ou c'est un composant on ne change pas le code
                        ' The item's tree type from OITT is prefixed with N before the last
                        ' character is kept, so an empty answer gives N and S gives S. P and A
                        ' then count as N, and T counts as N when the document says N. For
                        ' example, OITT S against document N adds a message.
                        Dim IT As String = Right("N" & SBOTools.GetSelect("SELECT ""TreeType"" from OITT where ""Code""='" & StrClean(treeT, False) & "'"), 1)
                        If IT = "P" OrElse IT = "A" Then IT = "N" 'C'est un kit : on le passe en sales
                        If IT = "T" AndAlso code = "N" Then IT = "N" 'C'est une nomenclature template : on la passe en palette
                        If IT <> code Then tmp &= "Catégorie de nomenclature invalide pour l'article " & FC.InnerText & " dans le document (OITT : " & IT & ";Document : " & code & ")." & vbCrLf
                    End If
                End If
            Next
            Return tmp
        End Function

        ''' <summary>
        ''' Updates the stored document from the XML and returns the API result code, with 0 as
        ''' success. In two-pass mode the first send uses the cleaned clone. Each send falls back
        ''' once on Browser.ReadXml and Update when the error text is empty or contains Erreur
        ''' interne. NewDoc is a fresh object, not opened with GetByKey. On overall success
        ''' VerifUpdate runs and may throw.
        ''' </summary>
        Public Function Update(Optional ByVal pAutoVerif As Boolean = True, Optional ByVal pByPassPrecheck As Boolean = False) As Integer
            Dim TEMP_FOLDER As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\~OPT1" & Format(Date.Now, "yyyyMMddhhmmssffff") & ".TMP"


            '******************************************************************
            '****** APPLICATION DES MODIFICATIONS AU DOCUMENT
            '******************************************************************
            Dim NewDoc As SAPquadaTec.Documents
            Dim Err As Integer
            Dim pDoc As String = Nothing
            If Not pByPassPrecheck Then
                pDoc = Me.PreCheck
                If pDoc <> "" Then Throw New Exception(pDoc)
            End If
            SBOTools.SBOcomp.XmlExportType = SAPquadaTec.BoXmlExportTypes.xet_ExportImportMode
            NewDoc = SBOTools.SBOcomp.GetBusinessObject(Me.DocType)
            SBOTools.SBOcomp.XMLAsString = True
            Dim tmpDoc As Xml.XmlDocument = Me.XMLDoc.Clone
            If Me.SaveMode = enXmlSaveMode.En2_Passe_CorrectionBugSAP_NULL_VIDE Then Me.Clean(tmpDoc.DocumentElement)
            '******************************************************************
            '****** ACTUALISATION DU DOCUMENT
            '******************************************************************
            Err = NewDoc.UpdateFromXML(StrCleanInnerXMLForDIAPI(tmpDoc.InnerXml.Replace(clsDocument.RelevantAttributeName & "=""TRUE""", "")))
            'REM : le premier retour d'erreur peut être vide dans le cas ou prévarrait l'YellowIsOut
            If Err <> 0 Then
                If SBOTools.SBOcomp.GetLastErrorDescription = "" OrElse SBOTools.SBOcomp.GetLastErrorDescription.Contains("Erreur interne") Then
                    SBOTools.AddLog(My.Application.Info.ProductName & " : XMLHelper.clsDocument.Update : Echec d'enregistrement avec NewDoc.UpdateFromXML sans message d'erreur en retour. -> Tentative avec NewDoc.Browser.ReadXML+Update", 2)
                    If System.Runtime.InteropServices.Marshal.IsComObject(NewDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(NewDoc)
                    NewDoc = SBOTools.SBOcomp.GetBusinessObject(Me.DocType)
                    SBOTools.SBOcomp.XMLAsString = True
                    NewDoc.Browser.ReadXml(StrCleanInnerXMLForDIAPI(tmpDoc.InnerXml.Replace(clsDocument.RelevantAttributeName & "=""TRUE""", "")), 0)
                    Err = NewDoc.Update
                    SBOTools.AddLog(My.Application.Info.ProductName & " : XMLHelper.clsDocument.Update : La tentative avec NewDoc.Browser.ReadXML a " & IIf(Err = 0, "réussie.", "échouée"), 2)
                End If
            End If

            If Err <> 0 Then
                SBOTools.AddLog(My.Application.Info.ProductName & " : XMLHelper.clsDocument.Update failed : " & SBOTools.SBOcomp.GetLastErrorDescription, 1)
            Else
                ' Second pass: the full XML, empty elements included, is sent to the same NewDoc,
                ' with its own fallback and its own failure log.
                If Me.SaveMode = enXmlSaveMode.En2_Passe_CorrectionBugSAP_NULL_VIDE Then
                    SBOTools.AddLog(My.Application.Info.ProductName & " : XMLHelper.clsDocument.Update : Deuxieme passe avec nodes vides explicites, pour vidage des champs autoalimenter par B1 (ItemDescription par exemple)", 5)
                    Err = NewDoc.UpdateFromXML(StrCleanInnerXMLForDIAPI(Me.ToString))
                    'REM : le premier retour d'erreur peut être vide dans le cas ou prévarrait l'YellowIsOut
                    If Err <> 0 Then
                        If SBOTools.SBOcomp.GetLastErrorDescription = "" OrElse SBOTools.SBOcomp.GetLastErrorDescription.Contains("Erreur interne") Then
                            SBOTools.AddLog(My.Application.Info.ProductName & " : XMLHelper.clsDocument.Update : Echec d'enregistrement (2ème passe) avec NewDoc.UpdateFromXML sans message d'erreur en retour. -> Tentative avec NewDoc.Browser.ReadXML+Update", 2)
                            If System.Runtime.InteropServices.Marshal.IsComObject(NewDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(NewDoc)
                            NewDoc = SBOTools.SBOcomp.GetBusinessObject(Me.DocType)
                            SBOTools.SBOcomp.XMLAsString = True
                            NewDoc.Browser.ReadXml(StrCleanInnerXMLForDIAPI(Me.ToString), 0)
                            Err = NewDoc.Update
                            SBOTools.AddLog(My.Application.Info.ProductName & " : XMLHelper.clsDocument.Update : La tentative avec NewDoc.Browser.ReadXML (2ème passe) a " & IIf(Err = 0, "réussie.", "échouée"), 2)
                        End If
                    End If
                    If Err <> 0 Then SBOTools.AddLog(My.Application.Info.ProductName & " : XMLHelper.clsDocument.Update failed : " & SBOTools.SBOcomp.GetLastErrorDescription, 1)
                End If
                ' VerifUpdate runs only when every pass succeeded. It reopens the document by key
                ' and may save corrections or throw.
                If Err = 0 Then VerifUpdate()
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(NewDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(NewDoc)
            Update = Err
        End Function
        Public Function GetAsXML() As String
            GetAsXML = Me.ToString
        End Function
        ''' <summary>
        ''' The company's XMLAsString flag decides whether pXML is XML text or a file path;
        ''' GetByKey, Add and Update set that flag to True.
        ''' </summary>
        Public Sub LoadFromXML(ByVal pXML As String)
            If SBOTools.SBOcomp.XMLAsString Then
                Me.LoadFromXMLString(pXML)
            Else
                Me.LoadFromXMLFile(pXML)
            End If
        End Sub
        Public Sub LoadFromXMLString(ByVal pXMLString As String)
            Me.XMLDoc.LoadXml(StrCleanInnerXML(pXMLString, False))
            InitObjetsFromXML()
        End Sub
        Public Sub LoadFromXMLFile(ByVal pFile As String)
            ' A file is loaded as is, without StrCleanInnerXML, unlike the string path.
            Me.XMLDoc.Load(pFile)
            InitObjetsFromXML()
        End Sub
    End Class


    ''' <Header>
    ''' <summary>Représente l'objet entête.</summary>
    ''' <remarks></remarks>
    ''' </Header>
    Public Class clsEnteteUserFields
        Private ReadOnly Entete As clsDocument
        Public Sub New(ByVal pEntete As clsDocument)
            Entete = pEntete
        End Sub
        ''' <summary>
        ''' Header user fields are plain header properties. SetField goes through
        ''' clsDocument.SetProp with default conversions, so a U_ field with a date column is
        ''' reformatted.
        ''' </summary>
        Public Sub SetField(ByVal pUserFieldName As String, ByVal pVal As String)
            Entete.SetProp(pUserFieldName, pVal)
        End Sub
        Public Function GetField(ByVal pUserFieldName As String) As String
            'On remonte aussi les UDF non connues du programme pour pallier une future évolution (rétrocompatibilité.)
            Return Entete.GetProp(pUserFieldName)
        End Function
    End Class

    ''' <summary>
    ''' Base of every row collection: it works on the row children of one container node of the
    ''' shared tree and keeps a cursor, _Row with its index CurrentLine. GetProp, SetProp and
    ''' PropExists move to row 0 when no row is current, and SetCurrentLine(0) on an empty
    ''' collection adds a row, so writing to an empty collection creates its first row.
    ''' </summary>
    Public MustInherit Class clsObjectWithRows
        Protected ReadOnly Doc As XMLHelper.clsDocument
        ''' <summary>
        ''' _Rows is resolved once in the constructor, so the container must exist in XMLDoc
        ''' beforehand. _Table names the table whose columns give U_ field types, and _Type is the
        ''' interface whose property types decide enum and date handling.
        ''' </summary>
        Protected _Rows As System.Xml.XmlNode
        Protected _Row As System.Xml.XmlNode = Nothing
        Protected _Table As String
        Protected _Type As System.Type
        Public UserFields As New clsObjectUserFields(Me)
        Private _CurrentLine As Integer = -1
        ''' <summary>
        ''' The private setter raises CurrentLine_Changed on every move, including Add, Delete,
        ''' InsertToIndex and MoveCurrentLineToIndex. Derived classes use it to refresh per-row
        ''' state.
        ''' </summary>
        Public Property CurrentLine As Integer
            Get
                Return _CurrentLine
            End Get
            Private Set(ByVal pCurrentLine As Integer)
                _CurrentLine = pCurrentLine
                CurrentLine_Changed()
            End Set
        End Property
        Public Sub New(ByVal pDoc As clsDocument, ByVal pXPath As String, ByVal pTable As String, ByVal pType As System.Type)
            Doc = pDoc
            _Rows = pDoc.XMLDoc.SelectSingleNode(pXPath)
            _Table = pTable
            _Type = pType
        End Sub

        ''' <summary>
        ''' Applies the same conversions as clsDocument.SetProp, with column types read from _Table
        ''' and property types from _Type. The DateTime branch has no '#' retry, so CDate must
        ''' accept the text as given.
        ''' </summary>
        Public Overridable Sub SetProp(ByVal pProperty As String, ByVal pVal As String, Optional ByVal pTranslateEnum As Boolean = True, Optional ByVal pReformatDate As Boolean = True)
            'A ce jour ( 2010-15-04 ), Accès au champ inexistant = Création/Affectation ; Accès existant = Affectation.

            'Verrue
            Static DateTyp As SAPquadaTec.Recordset = Nothing
            Static SBObob As SAPquadaTec.SBObob = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoBridge)
            Static DocInternalType As Hashtable = Nothing
            Dim ValStr As String = pVal
            If ValStr.Trim <> "" Then
                If pReformatDate AndAlso pProperty.StartsWith("U_") Then
                    If DocInternalType Is Nothing Then DocInternalType = New Hashtable
                    If Not DocInternalType.ContainsKey(pProperty) Then
                        If DateTyp Is Nothing Then
                            DateTyp = DirectCast(SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oRecordSet), SAPquadaTec.Recordset)
                            DateTyp.DoQuery("SELECT * FROM """ & _Table & """ WHERE 1=2")
                        End If
                        DocInternalType.Add(pProperty, DateTyp.Fields.Item(pProperty).Type)
                    End If
                    If pReformatDate AndAlso CInt(DocInternalType(pProperty)) = SAPquadaTec.BoFieldTypes.db_Date Then
                        If CDate(ValStr) = #12/30/1899# OrElse CDate(ValStr) = Nothing Then
                            ValStr = ""
                        Else
                            ValStr = SBOTools.Date2Str(CDate(ValStr))
                        End If
                    End If
                ElseIf pTranslateEnum AndAlso Me._Type.GetProperty(pProperty).PropertyType.Name.EndsWith("Enum") Then
                    Dim DocProptey_ValidEnumType As Type = Type.GetType("SAPquadaTec." & _Type.GetProperty(pProperty).PropertyType.Name & ",Interop.SAPquadaTec", False, True)
                    'ConvertValidValueToEnumValue() présente une limitation lorsque l'entrée est déjà numérique.
                    'avec un setVal le nécessaire est effectuer en amont avant le passage XML, en affectation direct, on s'arrange ici!
                    Try
                        ValStr = System.Enum.GetName(DocProptey_ValidEnumType, SBObob.ConvertValidValueToEnumValue(_Type.GetProperty(pProperty).PropertyType.Name, ValStr))
                    Catch ex As Exception
                        SBOTools.AddLog("XMLHelper.clsDocument.SetProp(" & pProperty & "," & pVal & ") : ConvertValidValueToEnumValue a échoué, on considère que c'est une EnumValue qui a été transmise ; pour de meilleurs performance, systématiquement envoyer la valeur présente en base et non la valeur de la EnumValue. (" & ex.Message & ")", 1)
                        'déjà numérique On convertie en chaine pour XML
                        ValStr = System.Enum.GetName(DocProptey_ValidEnumType, CInt(ValStr))
                    End Try
                ElseIf pReformatDate AndAlso Me._Type.GetProperty(pProperty).PropertyType.Name = "DateTime" Then
                    If CDate(ValStr) = #12/30/1899# OrElse CDate(ValStr) = Nothing Then
                        ValStr = ""
                    Else
                        ValStr = SBOTools.Date2Str(CDate(ValStr))
                    End If
                End If
            End If
            ' The value goes to the current row, which is row 0 when none is selected yet.
            If _Row Is Nothing Then SetCurrentLine(0)
            Dim n As System.Xml.XmlNode = _Row(pProperty)
            If n Is Nothing Then
                n = Me.Doc.XMLDoc.CreateNode(System.Xml.XmlNodeType.Element, pProperty, "")
                n.InnerText = ValStr
                Me._Row.AppendChild(n)
            Else
                n.InnerText = ValStr
            End If

            n.Attributes.RemoveAll()
            n.Attributes.Append(Me.Doc.XMLDoc.CreateAttribute(clsDocument.RelevantAttributeName))
            n.Attributes(clsDocument.RelevantAttributeName).Value = "TRUE"

        End Sub
        Public Function PropValueIsRelevant(ByVal pProperty As String) As Boolean
            With Me.Doc
                If Me._Row Is Nothing Then SetCurrentLine(0)
                Dim n As System.Xml.XmlNode = Me._Row(pProperty)
                If n Is Nothing Then Return False
                If n.Attributes(clsDocument.RelevantAttributeName) Is Nothing OrElse n.Attributes(clsDocument.RelevantAttributeName).Value <> "TRUE" Then Return False
                Return True
            End With
        End Function
        Public Function GetProp(ByVal pProperty As String) As String
            With Me.Doc
                If Me._Row Is Nothing Then SetCurrentLine(0)
                Dim n As System.Xml.XmlNode = Me._Row(pProperty)
                If n Is Nothing Then Return ""
                Return n.InnerText
            End With
        End Function
        Public Function PropExists(ByVal pProperty As String) As Boolean
            If Me._Row Is Nothing Then SetCurrentLine(0)
            If Me._Row(pProperty) Is Nothing Then Return False
            Return True
        End Function
        Public Sub RemoveProp(ByVal pProperty As String)
            If Me._Row Is Nothing Then SetCurrentLine(0)
            If Me.PropExists(pProperty) Then Me._Row.RemoveChild(Me._Row(pProperty))
        End Sub
        ''' <summary>
        ''' Empty hook; clsDocumentLines overrides it to attach a fresh batch-number wrapper to each
        ''' line it moves to.
        ''' </summary>
        Public Overridable Sub CurrentLine_Changed()
        End Sub
        ''' <summary>
        ''' Appends an empty row at the end and makes it current; with 3 rows, the new row becomes
        ''' CurrentLine 3.
        ''' </summary>
        Public Overridable Sub Add()
            Me._Row = Me.Doc.XMLDoc.CreateNode(System.Xml.XmlNodeType.Element, "row", "")
            Me._Rows.AppendChild(Me._Row)
            Me.CurrentLine = Count() - 1
        End Sub
        ''' <summary>
        ''' Removes the current row and keeps the same index when a row follows, otherwise takes the
        ''' previous one: with 3 rows and CurrentLine 2, deleting leaves CurrentLine 1. Deleting the
        ''' only row sets CurrentLine to -1 and _Row to Nothing.
        ''' </summary>
        Public Overridable Sub Delete()
            Me._Rows.RemoveChild(Me._Row)
            Me.CurrentLine = Min(Me._CurrentLine, Count() - 1)
            Me._Row = Me._Rows.SelectNodes("row").Item(Me._CurrentLine)
        End Sub
        Public Overridable Function Count() As Integer
            Count = Me._Rows.SelectNodes("row").Count
        End Function
        ''' <summary>
        ''' An index past the last row leaves _Row as Nothing with CurrentLine set to that index.
        ''' The next GetProp or SetProp then moves to row 0.
        ''' </summary>
        Public Overridable Sub SetCurrentLine(ByVal pIndex As Integer)
            If pIndex = 0 AndAlso Count() = 0 Then Me.Add()
            Me._Row = Me._Rows.SelectNodes("row").Item(pIndex)
            Me.CurrentLine = pIndex
        End Sub
        ''' <summary>
        ''' Scans rows in order and selects the first whose field text equals pFieldValue exactly as
        ''' a string, so 5 does not match 5.0. When nothing matches, it returns False and leaves the
        ''' cursor where it was, unless pExceptionIfNotFound is set.
        ''' </summary>
        Public Overridable Function SetCurrentLineByField(ByVal pFieldName As String, ByVal pFieldValue As String, Optional ByVal pExceptionIfNotFound As Boolean = False) As Boolean
            Dim i As Integer = 0
            Dim Found As Boolean = False
            Dim n As Xml.XmlNode
            Try
                Dim Nb As Integer = Count()
                Do While i < Nb AndAlso Not Found
                    n = (Me._Rows.SelectNodes("row").Item(i))(pFieldName)
                    If n IsNot Nothing Then
                        Found = n.InnerText = pFieldValue
                    End If
                    If Not Found Then i += 1
                Loop
                If Found Then
                    SetCurrentLine(i)
                    Return True
                ElseIf pExceptionIfNotFound Then
                    Throw New Exception("Not found")
                Else
                    Return False
                End If
            Catch ex As Exception
                ' Every failure, including the Not found raised above, is rethrown with the field,
                ' the value, the message and the stack trace in its text.
                Throw New Exception(pFieldName & " " & pFieldValue & " not found : " & ex.Message & ex.StackTrace, ex)
            End Try
        End Function
        ''' <summary>
        ''' Selects the first row where both fields match. A row matching only the first field is
        ''' passed over and the scan goes on.
        ''' </summary>
        Public Overridable Function SetCurrentLineBy2Fields(ByVal pField1Name As String, ByVal pField1Value As String, ByVal pField2Name As String, ByVal pField2Value As String, Optional ByVal pExceptionIfNotFound As Boolean = False) As Boolean
            Dim i As Integer = 0
            Dim Found As Boolean = False
            Dim n As Xml.XmlNode
            Try
                Dim Nb As Integer = Count()
                Do While i < Nb AndAlso Not Found
                    n = (Me._Rows.SelectNodes("row").Item(i))(pField1Name)
                    If n IsNot Nothing Then
                        Found = n.InnerText = pField1Value
                    End If
                    If Found Then
                        'Pour le premier filtre Found
                        n = (Me._Rows.SelectNodes("row").Item(i))(pField2Name)
                        If n Is Nothing Then
                            Found = False
                        Else
                            Found = n.InnerText = pField2Value
                        End If
                    End If
                    If Not Found Then i += 1
                Loop
                If Found Then
                    SetCurrentLine(i)
                    Return True
                ElseIf pExceptionIfNotFound Then
                    Throw New Exception("Not found")
                Else
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception(pField1Name & "=" & pField1Value & " + " & pField2Name & "=" & pField2Value & "  not found : " & ex.Message & ex.StackTrace, ex)
            End Try
        End Function
        ''' <summary>
        ''' Moves the current row node to pIndex among the container's children, which must all be
        ''' rows for these indexes to match. The row is still in the list when the reference child
        ''' is taken, so a forward move uses pIndex + 1: rows A B C D with B current, moved to 2,
        ''' insert B before D, giving A C B D. Moving to the last index finds no reference child,
        ''' and InsertBefore with Nothing appends.
        ''' </summary>
        Public Overridable Sub MoveCurrentLineToIndex(ByVal pIndex As Integer)
            Me._Rows.InsertBefore(Me._Rows.ChildNodes.Item(Me._CurrentLine), Me._Rows.ChildNodes.Item(If(pIndex > Me._CurrentLine, pIndex + 1, pIndex)))
            Me.CurrentLine = pIndex
        End Sub
        ''' <summary>
        ''' Inserts an empty row before the child at pIndex and makes it current. When pIndex equals
        ''' Count there is no reference child, so the row is appended.
        ''' </summary>
        Public Overridable Sub InsertToIndex(ByVal pIndex As Integer)
            Me._Row = Me.Doc.XMLDoc.CreateNode(System.Xml.XmlNodeType.Element, "row", "")
            Me._Rows.InsertBefore(Me._Row, Me._Rows.ChildNodes.Item(pIndex))
            Me.CurrentLine = pIndex
        End Sub
        ''' <summary>
        ''' Removes LineNum from each row except those whose LineStatus is bost_Close, which keep
        ''' theirs; the cursor ends on the last row.
        ''' </summary>
        Public Overridable Sub RemoveAllLineNum()
            For i = 0 To Me.Count() - 1
                Me.SetCurrentLine(i)
                If Me.GetProp("LineStatus") <> "bost_Close" Then Me.RemoveProp("LineNum")
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Row-level counterpart of clsEnteteUserFields: each call acts on the parent collection's
    ''' current row, so the caller positions that row first.
    ''' </summary>
    Public Class clsObjectUserFields
        Private ReadOnly ParentObject As clsObjectWithRows
        Public Sub New(ByVal pParentObject As clsObjectWithRows)
            ParentObject = pParentObject
        End Sub
        Public Sub SetField(ByVal pUserFieldName As String, ByVal pVal As String)
            ParentObject.SetProp(pUserFieldName, pVal)
        End Sub
        Public Function GetField(ByVal pUserFieldName As String) As String
            'On remonte aussi les UDF non connues du programme pour pallier une future évolution (rétrocompatibilité.)
            Return Me.ParentObject.GetProp(pUserFieldName)
        End Function
    End Class


    ''' <summary>
    ''' Document lines under /BOM/BO/Document_Lines, with U_ column types read from QUT1. Each move
    ''' to another line replaces BatchNumbers with a new wrapper bound to that line's index.
    ''' </summary>
    Public Class clsDocumentLines
        Inherits clsObjectWithRows
        ''' <summary>
        ''' Field initializers run after MyBase.New, so Doc is already set when the line expenses
        ''' collection is created.
        ''' </summary>
        Public Expenses As New clsLinesAdditionalExpenses(Doc)

        Public GlobalBatchNumbers As clsGlobalBatchNumbers
        Public BatchNumbers As clsLineBatchNumbers
        ''' <summary>
        ''' Per-line view onto the document's single batch list. It adds no row until the first
        ''' SetProp, which appends a batch row tagged with BaseLineNumber, the line index captured
        ''' at construction. Until then, GetProp returns an empty string and PropValueIsRelevant
        ''' returns False. Afterwards it acts on whatever row the global list is positioned on. A
        ''' new wrapper starts uninitialized, so after coming back to a line, the first SetProp adds
        ''' a further batch row for it.
        ''' </summary>
        Public Class clsLineBatchNumbers
            Friend ReadOnly Property BaseLineNumber As Integer
                Get
                    Return _BaseLineNumber
                End Get
            End Property
            Protected ReadOnly Property Line As clsDocumentLines
                Get
                    Return _Line
                End Get
            End Property
            Private _GlobalBatchNumbers As clsGlobalBatchNumbers
            Private _BaseLineNumber = -1
            Private _Line As clsDocumentLines
            Private _Initialized As Boolean = False
            Public Sub New(ByVal pLine As clsDocumentLines)
                _Line = pLine
                _GlobalBatchNumbers = _Line.Doc.Lines_BatchNumbers
                _BaseLineNumber = _Line.CurrentLine
            End Sub
            Public Sub SetProp(ByVal pProperty As String, ByVal pVal As String, Optional ByVal pTranslateEnum As Boolean = True, Optional ByVal pReformatDate As Boolean = True)
                If Not _Initialized Then Add()
                _GlobalBatchNumbers.SetProp(pProperty, pVal, pTranslateEnum, pReformatDate)
            End Sub
            Public Function PropValueIsRelevant(ByVal pProperty As String) As Boolean
                If Not _Initialized Then Return False
                Return _GlobalBatchNumbers.PropValueIsRelevant(pProperty)
            End Function
            Public Function GetProp(ByVal pProperty As String) As String
                If Not _Initialized Then Return ""
                Return _GlobalBatchNumbers.GetProp(pProperty)
            End Function
            ''' <summary>
            ''' Appending makes the new batch row the list's current row, so BaseLineNumber is
            ''' written to it before any other field.
            ''' </summary>
            Public Sub Add()
                _GlobalBatchNumbers.Add()
                _GlobalBatchNumbers.SetProp("BaseLineNumber", BaseLineNumber.ToString)
                _Initialized = True
            End Sub

            '**********************************
            Public Property BatchNumber As String
                Get
                    Return GetProp("BatchNumber")
                End Get
                Set(value As String)
                    SetProp("BatchNumber", value)
                End Set
            End Property
            Public Property Quantity As String
                Get
                    Return GetProp("Quantity")
                End Get
                Set(value As String)
                    SetProp("Quantity", value)
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Lines_BatchNumbers may still be Nothing here during InitSousObjets, which assigns
        ''' GlobalBatchNumbers again afterwards.
        ''' </summary>
        Public Sub New(ByVal pDoc As XMLHelper.clsDocument)
            MyBase.New(pDoc, "/BOM/BO/Document_Lines", "QUT1", GetType(SAPquadaTec.IDocument_Lines))
            GlobalBatchNumbers = pDoc.Lines_BatchNumbers
        End Sub
        ''' <summary>
        ''' LineNum is matched as text, so the node must hold the plain number string.
        ''' </summary>
        Public Function SetCurrentLineByNum(ByVal LineNum As Integer, Optional ByVal pExceptionIfNotFound As Boolean = False) As Boolean
            Return Me.SetCurrentLineByField("LineNum", LineNum.ToString, pExceptionIfNotFound)

        End Function
        ''' <summary>
        ''' Runs on every change of CurrentLine, Add and Delete included.
        ''' </summary>
        Public Overrides Sub CurrentLine_Changed()
            MyBase.CurrentLine_Changed()
            BatchNumbers = New clsLineBatchNumbers(Me)
        End Sub
    End Class

    ''' <summary>
    ''' Header-level additional expenses under DocumentsAdditionalExpenses, with column types from
    ''' QUT3.
    ''' </summary>
    Public Class clsAdditionalExpenses
        Inherits clsObjectWithRows
        Public Sub New(ByVal pDoc As XMLHelper.clsDocument)
            MyBase.New(pDoc, "/BOM/BO/DocumentsAdditionalExpenses", "QUT3", GetType(SAPquadaTec.IDocumentsAdditionalExpenses))
        End Sub
        Public Function SetCurrentLineByExpenseCode(ByVal ExpenseCode As Integer, Optional ByVal pExceptionIfNotFound As Boolean = False) As Boolean
            Return Me.SetCurrentLineByField("ExpenseCode", ExpenseCode.ToString, pExceptionIfNotFound)
        End Function
        Public Property ExpenseCode() As Integer
            Get
                Return CInt(xVal(Me.GetProp("ExpenseCode")))
            End Get
            Set(ByVal value As Integer)
                ' The Integer is converted implicitly, so no leading space is added, unlike the
                ' Str used for LineTotal.
                Me.SetProp("ExpenseCode", value)
            End Set
        End Property
        Public Property LineTotal() As Double
            Get
                Return xVal(Me.GetProp("LineTotal"))
            End Get
            Set(ByVal value As Double)
                Me.SetProp("LineTotal", Str(value))
            End Set
        End Property
    End Class
    Public Class clsLinesAdditionalExpenses
        Inherits clsObjectWithRows
        Public Sub New(ByVal pDoc As XMLHelper.clsDocument)
            MyBase.New(pDoc, "/BOM/BO/Document_LinesAdditionalExpenses", "QUT2", GetType(SAPquadaTec.IDocument_LinesAdditionalExpenses))
        End Sub
        Public Function SetCurrentLineByExpenseCode(ByVal ExpenseCode As Integer, Optional ByVal pExceptionIfNotFound As Boolean = False) As Boolean
            Return Me.SetCurrentLineByField("ExpenseCode", ExpenseCode.ToString, pExceptionIfNotFound)
        End Function
        ''' <summary>
        ''' LineNumber is the expense row's own field, matched together with ExpenseCode.
        ''' </summary>
        Public Function SetCurrentLineByExpenseCodeLineNum(ByVal ExpenseCode As Integer, ByVal LineNum As Integer, Optional ByVal pExceptionIfNotFound As Boolean = False) As Boolean
            Return Me.SetCurrentLineBy2Fields("ExpenseCode", ExpenseCode.ToString, "LineNumber", LineNum.ToString, pExceptionIfNotFound)
        End Function
        Public Property ExpenseCode() As Integer
            Get
                Return CInt(xVal(Me.GetProp("ExpenseCode")))
            End Get
            Set(ByVal value As Integer)
                Me.SetProp("ExpenseCode", value)
            End Set
        End Property
        Public Property LineTotal() As Double
            Get
                Return xVal(Me.GetProp("LineTotal"))
            End Get
            Set(ByVal value As Double)
                Me.SetProp("LineTotal", Str(value))
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Tax extension rows kept in step with AddressExtension rows: each structural operation runs
    ''' on both collections. The overloads taking True perform only the base operation, which lets
    ''' each class update its partner without the partner calling back in a loop. With False they
    ''' behave like the plain method.
    ''' </summary>
    Public Class clsTaxExtension
        Inherits clsObjectWithRows
        Dim _AddressExtension As clsAddressExtension = Nothing
        Dim _htCorresp As Hashtable = Nothing
        ''' <summary>
        ''' The partner is created here with Me passed in, so clsAddressExtension does not build a
        ''' second TaxExtension.
        ''' </summary>
        Public Sub New(ByVal pDoc As XMLHelper.clsDocument)
            MyBase.New(pDoc, "/BOM/BO/TaxExtension", "QUT12", GetType(SAPquadaTec.ITaxExtension))
            pDoc.AddressExtension = New clsAddressExtension(pDoc, Me)
            _AddressExtension = pDoc.AddressExtension
            _htCorresp = pDoc.htCorrespTaxAdr
        End Sub
        Public Overrides Sub SetProp(pProperty As String, pVal As String, Optional ByVal pTranslateEnum As Boolean = True, Optional ByVal pReformatDate As Boolean = True)
            If pVal Is Nothing Then pVal = ""
            ' StreetNo fields are not stored on the tax row: a name ending in B goes to
            ' BillToStreetNo, and any other, such as StreetNoS, goes to ShipToStreetNo of the
            ' address row. Case is ignored in both tests.
            If pProperty.StartsWith("StreetNo", StringComparison.CurrentCultureIgnoreCase) Then
                If pProperty.EndsWith("B", StringComparison.CurrentCultureIgnoreCase) Then
                    _AddressExtension.SetProp("BillToStreetNo", pVal, pTranslateEnum, pReformatDate)
                Else
                    _AddressExtension.SetProp("ShipToStreetNo", pVal, pTranslateEnum, pReformatDate)
                End If
            Else
                MyBase.SetProp(pProperty, pVal, pTranslateEnum, pReformatDate)

                ' Mirroring stops after one round. Setting StreetS writes ShipToStreet on the
                ' address row, whose own SetProp then finds StreetS already equal and writes
                ' nothing back. The comparison uses the stored, converted value, while the partner
                ' receives the raw pVal.
                If _htCorresp.ContainsKey(pProperty) Then
                    Dim CorrespProp As String = _htCorresp(pProperty)
                    If _AddressExtension.GetProp(CorrespProp) <> GetProp(pProperty) Then _AddressExtension.SetProp(_htCorresp(pProperty), pVal, pTranslateEnum, pReformatDate)
                End If
            End If
        End Sub
        ''' <summary>
        ''' A plain Add appends a row to both collections; the partner is called with True so that
        ''' it adds only its own row.
        ''' </summary>
        Public Overrides Sub Add()
            MyBase.Add()
            _AddressExtension.Add(True)
        End Sub

        Public Overloads Sub Add(ByVal pFromAddressExtension As Boolean)
            If pFromAddressExtension Then
                MyBase.Add()
            Else
                Me.Add()
            End If
        End Sub
        Public Overrides Sub Delete()
            MyBase.Delete()
            _AddressExtension.Delete(True)
        End Sub
        Public Overloads Sub Delete(ByVal pFromAddressExtension As Boolean)
            If pFromAddressExtension Then
                MyBase.Delete()
            Else
                Me.Delete()
            End If
        End Sub
        ''' <summary>
        ''' Every move also moves the address row to the same index; SetCurrentLine(0) on an empty
        ''' collection thereby adds a row to both.
        ''' </summary>
        Public Overrides Sub SetCurrentLine(pIndex As Integer)
            MyBase.SetCurrentLine(pIndex)
            _AddressExtension.SetCurrentLine(pIndex, True)
        End Sub

        Public Overloads Sub SetCurrentLine(pIndex As Integer, pFromAddressExtension As Boolean)
            If pFromAddressExtension Then
                MyBase.SetCurrentLine(pIndex)
            Else
                Me.SetCurrentLine(pIndex)
            End If
        End Sub
        Public Overrides Sub InsertToIndex(pIndex As Integer)
            MyBase.InsertToIndex(pIndex)
            _AddressExtension.InsertToIndex(pIndex, True)
        End Sub
        Public Overloads Sub InsertToIndex(pIndex As Integer, pFromAddressExtension As Boolean)
            If pFromAddressExtension Then
                MyBase.InsertToIndex(pIndex)
            Else
                Me.InsertToIndex(pIndex)
            End If
        End Sub
        Public Overrides Sub MoveCurrentLineToIndex(pIndex As Integer)
            MyBase.MoveCurrentLineToIndex(pIndex)
            _AddressExtension.MoveCurrentLineToIndex(pIndex, True)
        End Sub
        Public Overloads Sub MoveCurrentLineToIndex(pIndex As Integer, pFromAddressExtension As Boolean)
            If pFromAddressExtension Then
                MyBase.MoveCurrentLineToIndex(pIndex)
            Else
                Me.MoveCurrentLineToIndex(pIndex)
            End If
        End Sub
        Public Overrides Sub RemoveAllLineNum()
            MyBase.RemoveAllLineNum()
            _AddressExtension.RemoveAllLineNum(True)
        End Sub
        Public Overloads Sub RemoveAllLineNum(ByVal pFromAddressExtension As Boolean)
            If pFromAddressExtension Then
                MyBase.RemoveAllLineNum()
            Else
                Me.RemoveAllLineNum()
            End If
        End Sub
        Public Overrides Function SetCurrentLineByField(pFieldName As String, pFieldValue As String, Optional pExceptionIfNotFound As Boolean = False) As Boolean
            SetCurrentLineByField = MyBase.SetCurrentLineByField(pFieldName, pFieldValue, pExceptionIfNotFound)
            _AddressExtension.SetCurrentLine(Me.CurrentLine, True)
        End Function
        Public Overloads Function SetCurrentLineByField(pFieldName As String, pFieldValue As String, pExceptionIfNotFound As Boolean, pFromAddressExtension As Boolean) As Boolean
            If pFromAddressExtension Then
                SetCurrentLineByField = MyBase.SetCurrentLineByField(pFieldName, pFieldValue, pExceptionIfNotFound)
            Else
                SetCurrentLineByField = Me.SetCurrentLineByField(pFieldName, pFieldValue, pExceptionIfNotFound)
            End If
        End Function
        Public Overrides Function SetCurrentLineBy2Fields(pField1Name As String, pField1Value As String, pField2Name As String, pField2Value As String, Optional pExceptionIfNotFound As Boolean = False) As Boolean
            Return MyBase.SetCurrentLineBy2Fields(pField1Name, pField1Value, pField2Name, pField2Value, pExceptionIfNotFound)
        End Function
        Public Overloads Function SetCurrentLineBy2Fields(pField1Name As String, pField1Value As String, pField2Name As String, pField2Value As String, pExceptionIfNotFound As Boolean, pFromAddressExtension As Boolean) As Boolean
            If pFromAddressExtension Then
                Return MyBase.SetCurrentLineBy2Fields(pField1Name, pField1Value, pField2Name, pField2Value, pExceptionIfNotFound)
            Else
                Return Me.SetCurrentLineBy2Fields(pField1Name, pField1Value, pField2Name, pField2Value, pExceptionIfNotFound)
            End If
        End Function
    End Class
    ''' <summary>
    ''' Address extension rows, the partner of TaxExtension, with the same pairing scheme: overrides
    ''' act on both collections, and the overloads taking True act only on this one. Both classes
    ''' read U_ column types from QUT12.
    ''' </summary>
    Public Class clsAddressExtension
        Inherits clsObjectWithRows
        Dim _TaxExtension As clsTaxExtension = Nothing
        Dim _htCorresp As Hashtable = Nothing
        ''' <summary>
        ''' Without a given partner, it reuses the document's TaxExtension or creates one. A newly
        ''' created one replaces pDoc.AddressExtension with its own new partner in its constructor.
        ''' </summary>
        Public Sub New(ByVal pDoc As XMLHelper.clsDocument, Optional ByVal pTaxExtension As clsTaxExtension = Nothing)
            MyBase.New(pDoc, "/BOM/BO/AddressExtension", "QUT12", GetType(SAPquadaTec.IAddressExtension))
            If pTaxExtension Is Nothing Then
                If pDoc.TaxExtension Is Nothing Then pDoc.TaxExtension = New clsTaxExtension(pDoc)
                _TaxExtension = pDoc.TaxExtension
            Else
                _TaxExtension = pTaxExtension
            End If
            _htCorresp = pDoc.htCorrespAdrTax
        End Sub
        ''' <summary>
        ''' Writes the value, then copies it to the paired TaxExtension field when the name is in
        ''' htCorrespAdrTax and the values differ, for example ShipToCity to CityS.
        ''' </summary>
        Public Overrides Sub SetProp(pProperty As String, pVal As String, Optional ByVal pTranslateEnum As Boolean = True, Optional ByVal pReformatDate As Boolean = True)
            MyBase.SetProp(pProperty, pVal, pTranslateEnum, pReformatDate)
            If _htCorresp.ContainsKey(pProperty) Then
                Dim CorrespProp As String = _htCorresp(pProperty)
                If _TaxExtension.GetProp(CorrespProp) <> GetProp(pProperty) Then _TaxExtension.SetProp(_htCorresp(pProperty), pVal, pTranslateEnum, pReformatDate)
            End If
        End Sub
        Public Overrides Sub Add()
            MyBase.Add()
            _TaxExtension.Add(True)
        End Sub
        Public Overloads Sub Add(ByVal pFromTaxExtension As Boolean)
            If pFromTaxExtension Then
                MyBase.Add()
            Else
                Me.Add()
            End If
        End Sub
        Public Overrides Sub Delete()
            MyBase.Delete()
            _TaxExtension.Delete(True)
        End Sub
        Public Overloads Sub Delete(ByVal pFromTaxExtension As Boolean)
            If pFromTaxExtension Then
                MyBase.Delete()
            Else
                Me.Delete()
            End If
        End Sub
        Public Overrides Sub SetCurrentLine(pIndex As Integer)
            MyBase.SetCurrentLine(pIndex)
            _TaxExtension.SetCurrentLine(pIndex, True)
        End Sub

        Public Overloads Sub SetCurrentLine(pIndex As Integer, pFromTaxExtension As Boolean)
            If pFromTaxExtension Then
                MyBase.SetCurrentLine(pIndex)
            Else
                Me.SetCurrentLine(pIndex)
            End If
        End Sub
        Public Overrides Sub InsertToIndex(pIndex As Integer)
            MyBase.InsertToIndex(pIndex)
            _TaxExtension.InsertToIndex(pIndex, True)
        End Sub
        Public Overloads Sub InsertToIndex(pIndex As Integer, pFromTaxExtension As Boolean)
            If pFromTaxExtension Then
                MyBase.InsertToIndex(pIndex)
            Else
                Me.InsertToIndex(pIndex)
            End If
        End Sub
        Public Overrides Sub MoveCurrentLineToIndex(pIndex As Integer)
            MyBase.MoveCurrentLineToIndex(pIndex)
            _TaxExtension.MoveCurrentLineToIndex(pIndex, True)
        End Sub
        Public Overloads Sub MoveCurrentLineToIndex(pIndex As Integer, pFromTaxExtension As Boolean)
            If pFromTaxExtension Then
                MyBase.MoveCurrentLineToIndex(pIndex)
            Else
                Me.MoveCurrentLineToIndex(pIndex)
            End If
        End Sub
        Public Overrides Sub RemoveAllLineNum()
            MyBase.RemoveAllLineNum()
            _TaxExtension.RemoveAllLineNum(True)
        End Sub
        Public Overloads Sub RemoveAllLineNum(ByVal pFromTaxExtension As Boolean)
            If pFromTaxExtension Then
                MyBase.RemoveAllLineNum()
            Else
                Me.RemoveAllLineNum()
            End If
        End Sub
        Public Overrides Function SetCurrentLineByField(pFieldName As String, pFieldValue As String, Optional pExceptionIfNotFound As Boolean = False) As Boolean
            SetCurrentLineByField = MyBase.SetCurrentLineByField(pFieldName, pFieldValue, pExceptionIfNotFound)
            _TaxExtension.SetCurrentLine(Me.CurrentLine, True)
        End Function
        Public Overloads Function SetCurrentLineByField(pFieldName As String, pFieldValue As String, pExceptionIfNotFound As Boolean, pFromTaxExtension As Boolean) As Boolean
            If pFromTaxExtension Then
                SetCurrentLineByField = MyBase.SetCurrentLineByField(pFieldName, pFieldValue, pExceptionIfNotFound)
            Else
                SetCurrentLineByField = Me.SetCurrentLineByField(pFieldName, pFieldValue, pExceptionIfNotFound)
            End If
        End Function
        Public Overrides Function SetCurrentLineBy2Fields(pField1Name As String, pField1Value As String, pField2Name As String, pField2Value As String, Optional pExceptionIfNotFound As Boolean = False) As Boolean
            Return MyBase.SetCurrentLineBy2Fields(pField1Name, pField1Value, pField2Name, pField2Value, pExceptionIfNotFound)
        End Function
        Public Overloads Function SetCurrentLineBy2Fields(pField1Name As String, pField1Value As String, pField2Name As String, pField2Value As String, pExceptionIfNotFound As Boolean, pFromTaxExtension As Boolean) As Boolean
            If pFromTaxExtension Then
                Return MyBase.SetCurrentLineBy2Fields(pField1Name, pField1Value, pField2Name, pField2Value, pExceptionIfNotFound)
            Else
                Return Me.SetCurrentLineBy2Fields(pField1Name, pField1Value, pField2Name, pField2Value, pExceptionIfNotFound)
            End If
        End Function
    End Class
    ''' <summary>
    ''' One flat list of batch rows for the whole document under /BOM/BO/BatchNumbers, with column
    ''' types from OBTN. Each row is tied to its document line only by the BaseLineNumber that
    ''' clsLineBatchNumbers writes.
    ''' </summary>
    Public Class clsGlobalBatchNumbers
        Inherits clsObjectWithRows
        Public Sub New(ByVal pDoc As XMLHelper.clsDocument)
            MyBase.New(pDoc, "/BOM/BO/BatchNumbers", "OBTN", GetType(SAPquadaTec.IBatchNumbers))
        End Sub
    End Class
End Class
