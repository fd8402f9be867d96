#Region "Imports"
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Xml.Serialization
Imports B1_AutoPriceLists_Tools.IXVINOR_SBOModule
Imports SAPquadaTec
#End Region

<Serializable()> _
Partial Public Class B1PriceLists : Implements System.Runtime.Serialization.ISerializable
    Private Const B1AutoPrixAchatKey As String = "YOUR_B1AUTOPRIXACHAT_KEY"

    Public DBName As String
#Region "ZU"

    ''' <summary>
    ''' Valid indexes for ZU_ListName, ZU_Src and ZU_Devise run from 0 to ZU_ListCount - 1.
    ''' </summary>
    Public ReadOnly Property ZU_ListCount() As Integer
        Get
            Return ListZUParams.Count
        End Get
    End Property
    Default Public ReadOnly Property ZU_ListName(ByVal i As Integer) As String
        Get
            Dim c As Integer = 0

            ' The entries are walked with a counter because they are only enumerated here, never
            ' indexed. A negative or too large i matches no entry, so the loop ends and "" is
            ' returned instead of throwing.
            For Each s As String In ListZUParams
                If c = i Then
                    ' The entry must contain "@ZU:", as AddPriceList_FromZU guarantees. Otherwise
                    ' IndexOf gives -1 and Substring throws.
                    Return s.Substring(0, s.IndexOf("@ZU:")).Replace("@List:", "")
                Else
                    c += 1
                End If
            Next
            Return ""
        End Get
    End Property
    Public ReadOnly Property ZU_Src(ByVal i As Integer) As String
        Get
            Dim c As Integer = 0

            For Each s As String In ListZUParams
                If c = i Then
                    ' Everything from the first "@ZU:" onwards is kept, e.g.
                    ' "@ZU:PrixZU@Devise:EUR". The "@Devise:" part is then cut off and the marker
                    ' removed, giving "PrixZU".
                    Dim Src As String = s.Substring(s.IndexOf("@ZU:"))
                    Return Src.Substring(0, Src.IndexOf("@Devise:")).Replace("@ZU:", "")
                Else
                    c += 1
                End If
            Next
            Return ""
        End Get
    End Property
    Public ReadOnly Property ZU_Devise(ByVal i As Integer) As String
        Get
            Dim c As Integer = 0

            For Each s As String In ListZUParams
                If c = i Then
                    ' The currency is the text after "@Devise:", e.g. "EUR". Replace removes every
                    ' occurrence of the marker, so a currency containing "@Devise:" would lose
                    ' that text too.
                    Return s.Substring(s.IndexOf("@Devise:")).Replace("@Devise:", "")
                Else
                    c += 1
                End If
            Next
            Return ""
        End Get
    End Property
    Public Sub AddPriceList_FromZU(ByVal PriceList As String, ByVal ZU As String, ByVal Devise As String)
        ' An empty part would make the stored entry unreadable in a useful way, so the whole rule
        ' is refused with an exception and nothing is added.
        If PriceList = "" OrElse ZU = "" OrElse Devise = "" Then
            Throw New Exception("Impossible d'ajouter le paramètre. Définition incomplète")
        Else
            ' Example: ("Tarif1", "PrixZU", "EUR") is stored as
            ' "@List:Tarif1@ZU:PrixZU@Devise:EUR". Entries are not checked for duplicates, so the
            ' same rule can be added twice.
            ListZUParams.Add("@List:" & PriceList & "@ZU:" & ZU & "@Devise:" & Devise)
        End If
    End Sub
#End Region

#Region "SQL"

    Public ReadOnly Property SQL_ListCount() As Integer
        Get
            Return ListSQLParams.Count
        End Get
    End Property
    ''' <summary>
    ''' Reads back the price-list part of the i-th SQL rule. It returns "" when i is out of range,
    ''' in the same way as ZU_ListName.
    ''' </summary>
    Public ReadOnly Property SQL_ListName(ByVal i As Integer) As String
        Get
            Dim c As Integer = 0

            For Each s As String In ListSQLParams
                If c = i Then
                    ' For "@List:Tarif2@SQL:SELECT ..." the text before the first "@SQL:" is
                    ' "@List:Tarif2", which gives "Tarif2".
                    Return s.Substring(0, s.IndexOf("@SQL:")).Replace("@List:", "")
                Else
                    c += 1
                End If
            Next
            Return ""
        End Get
    End Property
    Public ReadOnly Property SQL_Src(ByVal i As Integer) As String
        Get
            Dim c As Integer = 0

            For Each s As String In ListSQLParams
                If c = i Then
                    ' The statement is everything after the first "@SQL:". Replace then removes
                    ' every "@SQL:", including any inside the statement itself.
                    Dim Src As String = s.Substring(s.IndexOf("@SQL:"))
                    Return Src.Replace("@SQL:", "")
                Else
                    c += 1
                End If
            Next
            Return ""
        End Get
    End Property
    Public Sub AddPriceList_FromSQL(ByVal PriceList As String, ByVal SQL_Statement As String)
        ' An empty list name or statement is refused with an exception, and no entry is added.
        If PriceList = "" OrElse SQL_Statement = "" Then
            Throw New Exception("Impossible d'ajouter le paramètre. Définition incomplète")
        Else
            ListSQLParams.Add("@List:" & PriceList & "@SQL:" & SQL_Statement)
        End If
    End Sub
    Public SQL_LoadItemSpecificZU As String
    Public SQL_LoadItemComplement As String
#End Region

#Region "Update SAP Document"
    Public DocumentToUpdate As String
    Public BasePriceListDoc As String
    Public BasePriceListDoc2 As String
#End Region

#Region "Update SAP BasePrice Document from Lots"
    Public BasePriceZULots As String
    Public BasePriceQuery As String
    Public BasePricePrecalcul As String
#End Region

#Region "Update NomenclaturePrice"
    Public BasePriceNomenclautreComponents As String
    Public TargetPriceListNomenclatures As String
    Public BasePriceNomenclautreVteComponents As String
    Public TargetPriceListNomenclaturesVte As String
#End Region

#Region "Update NomenclaturePrice Composants"
#End Region

#Region "Update BoM Disassembly"
    Public DisassemblyBoM_BasePrice As String
    Private Const en_DisassemblyBoM_VentilationType_strQty As String = "Quantité"
    Private Const en_DisassemblyBoM_VentilationType_strUDF As String = "ZU Coefficient"
    ''' <summary>
    ''' Gives the display text stored for a distribution type;
    ''' en_DisassemblyBoM_VentilationType_ToEnum turns it back into the type. Both functions use the
    ''' same two constants, so changing a constant text keeps the round trip working.
    ''' </summary>
    Public Shared Function en_DisassemblyBoM_VentilationType_ToString(pVentilationType As en_DisassemblyBoM_VentilationType) As String
        Select Case pVentilationType
            Case en_DisassemblyBoM_VentilationType.Quantity
                Return en_DisassemblyBoM_VentilationType_strQty
            Case en_DisassemblyBoM_VentilationType.UDF_Coeff
                Return en_DisassemblyBoM_VentilationType_strUDF
            Case Else
                ' For a value with no text, a message is returned rather than an exception. It
                ' includes the numeric value, e.g. 5 gives "... ventilation "5"".
                Return "Pas de texte défini pour le type de ventilation """ & CInt(pVentilationType) & """"
        End Select
    End Function
    ''' <summary>
    ''' Only the exact UDF text maps to UDF_Coeff. Any other string, including "" or a misspelling,
    ''' falls back to Quantity.
    ''' </summary>
    Public Shared Function en_DisassemblyBoM_VentilationType_ToEnum(pStr As String) As en_DisassemblyBoM_VentilationType
        Select Case pStr
            Case en_DisassemblyBoM_VentilationType_strUDF
                Return en_DisassemblyBoM_VentilationType.UDF_Coeff
            Case Else
                Return en_DisassemblyBoM_VentilationType.Quantity
        End Select
    End Function
#End Region

#Region "Update UnitPrice"
    Public UnitPriceSalesDocumentToUpdate As String
    Public UnitPricePurchaseDocumentToUpdate As String
    Public UnitPriceListSalesDoc As String
    Public UnitPriceListPurDoc As String
    Public UnitPriceListSalesDocQuery As String
    Public UnitPriceListPurDocQuery As String
#End Region


#Region "Update ZULots"
    Public Sub AddZULots(ByVal ZU As String, ByVal SQL_Statement As String)
        ' Both parts are required; if either is empty, an exception is raised and the list is
        ' unchanged.
        If ZU = "" OrElse SQL_Statement = "" Then
            Throw New Exception("Impossible d'ajouter le paramètre. Définition incomplète")
        Else
            ListLotsParams.Add("@ZU:" & ZU & "@SQL:" & SQL_Statement)
        End If
    End Sub
    Public ReadOnly Property Lots_ZUCount() As Integer
        Get
            Return ListLotsParams.Count
        End Get
    End Property
    Public ReadOnly Property Lots_ZUName(ByVal i As Integer) As String
        Get
            Dim c As Integer = 0

            For Each s As String In ListLotsParams
                If c = i Then
                    ' For "@ZU:PrixLot@SQL:SELECT ..." the part before "@SQL:" is "@ZU:PrixLot",
                    ' giving "PrixLot".
                    Return s.Substring(0, s.IndexOf("@SQL:")).Replace("@ZU:", "")
                Else
                    c += 1
                End If
            Next
            Return ""
        End Get
    End Property
    Public ReadOnly Property Lots_Src(ByVal i As Integer) As String
        Get
            Dim c As Integer = 0

            For Each s As String In ListLotsParams
                If c = i Then
                    ' As with SQL_Src, the statement is everything after the first "@SQL:", with
                    ' every "@SQL:" marker removed.
                    Dim Src As String = s.Substring(s.IndexOf("@SQL:"))
                    Return Src.Replace("@SQL:", "")
                Else
                    c += 1
                End If
            Next
            Return ""
        End Get
    End Property
#End Region


#Region "Serialization"

    ''' <summary>
    ''' The SOAP formatter calls GetObjectData, so the XML holds exactly the keys written there. The
    ''' stream bytes are then turned into text as UTF-8.
    ''' </summary>
    Public Function ToXML() As String

        Dim str As New IO.MemoryStream
        Dim formatter As New System.Runtime.Serialization.Formatters.Soap.SoapFormatter

        formatter.Serialize(str, Me)
        Return System.Text.Encoding.UTF8.GetString(str.ToArray())

    End Function

    ''' <summary>
    ''' Turns text made by ToXML back into an object. The string is encoded as UTF-8 into a byte
    ''' buffer, and that buffer is given to the SOAP formatter.
    ''' </summary>
    Public Shared Function FromXML(sXML As String) As [B1PriceLists]

        Dim formatter As New System.Runtime.Serialization.Formatters.Soap.SoapFormatter
        ' In VB the bound is the upper index, so the buffer holds sXML.Length * 2 + 1 bytes.
        Dim bytes() As Byte = New Byte(sXML.Length * 2) {}

        System.Text.Encoding.UTF8.GetBytes(sXML, 0, sXML.Length, bytes, 0)

        Dim str As New IO.MemoryStream(bytes)
        ' TypeFormat is set before Deserialize, so it applies while this stream is read.
        formatter.TypeFormat = System.Runtime.Serialization.Formatters.FormatterTypeStyle.XsdString

        ' DirectCast throws InvalidCastException if the stream holds an object of another type.
        Return DirectCast(formatter.Deserialize(str), [B1PriceLists])

    End Function

    ''' <summary>
    ''' Writes every setting under a key equal to its field name. Any code reading the data back
    ''' must use the same key names.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Try
            info.AddValue("DBName", DBName)
            info.AddValue("UpdatePricesFromZU", UpdatePricesFromZU)
            ' The rule lists are stored as whole objects, with each entry kept in its tagged
            ' string form.
            info.AddValue("ListZUParams", ListZUParams)
            info.AddValue("ZU_Do_Precalcul", ZU_Do_Precalcul)
            info.AddValue("ZU_Precalcul", ZU_Precalcul)
            info.AddValue("UpdatePricesFromSQL", UpdatePricesFromSQL)
            info.AddValue("ListSQLParams", ListSQLParams)
            info.AddValue("SQL_Do_Precalcul", SQL_Do_Precalcul)
            info.AddValue("SQL_Precalcul", SQL_Precalcul)
            info.AddValue("SQL_LoadItemSpecificZUMode", SQL_LoadItemSpecificZUMode)
            info.AddValue("SQL_LoadItemSpecificZU", SQL_LoadItemSpecificZU)
            info.AddValue("SQL_LoadItemComplement", SQL_LoadItemComplement)
            info.AddValue("UpdateBasePriceOnDoc", UpdateBasePriceOnDoc)
            info.AddValue("UpdateQuotation", UpdateQuotation)
            info.AddValue("UpdateOrders", UpdateOrders)
            info.AddValue("UpdateDeliveries", UpdateDeliveries)
            info.AddValue("UpdateInvoices", UpdateInvoices)
            info.AddValue("UpdateReturns", UpdateReturns)
            info.AddValue("UpdateCreditNotes", UpdateCreditNotes)
            info.AddValue("DocumentToUpdate", DocumentToUpdate)
            info.AddValue("BasePriceListDoc", BasePriceListDoc)
            info.AddValue("UseBasePriceListDoc2", UseBasePriceListDoc2)
            info.AddValue("BasePriceListDoc2", BasePriceListDoc2)
            info.AddValue("UpdateBasePriceDocsFromLots", UpdateBasePriceDocsFromLots)
            info.AddValue("BasePriceZULots", BasePriceZULots)
            info.AddValue("BasePriceFromQuery", BasePriceFromQuery)
            info.AddValue("BasePriceQuery", BasePriceQuery)
            info.AddValue("BasePricePrecalcul", BasePricePrecalcul)
            info.AddValue("UpdateNomenclatureCostPrice", UpdateNomenclatureCostPrice)
            info.AddValue("BasePriceNomenclautreComponents", BasePriceNomenclautreComponents)
            info.AddValue("TargetPriceListNomenclatures", TargetPriceListNomenclatures)
            info.AddValue("UpdateNomenclatureConvertDPA", UpdateNomenclatureConvertDPA)
            info.AddValue("UpdateNomenclatureVteCostPrice", UpdateNomenclatureVteCostPrice)
            info.AddValue("BasePriceNomenclautreVteComponents", BasePriceNomenclautreVteComponents)
            info.AddValue("TargetPriceListNomenclaturesVte", TargetPriceListNomenclaturesVte)
            info.AddValue("UpdateNomenclatureVteConvertDPA", UpdateNomenclatureVteConvertDPA)
            info.AddValue("UpdateNomenclatureCompPrice", UpdateNomenclatureCompPrice)
            info.AddValue("UpdateNomenclatureAssComp", UpdateNomenclatureAssComp)
            info.AddValue("UpdateNomenclatureModelComp", UpdateNomenclatureModelComp)
            info.AddValue("UpdateNomenclatureVentesComp", UpdateNomenclatureVentesComp)
            info.AddValue("UpdateNomenclatureProdComp", UpdateNomenclatureProdComp)
            ' Enum fields are stored as Integer through CInt, so the number, not the member name,
            ' is what ends up in the XML.
            info.AddValue("UpdateNomenclatureProdComp_CalculationMethod", CInt(UpdateNomenclatureProdComp_CalculationMethod))
            info.AddValue("DisassemblyBoM_BasePrice", DisassemblyBoM_BasePrice)
            info.AddValue("DisassemblyBoM_VentilationType", CInt(DisassemblyBoM_VentilationType))
            info.AddValue("UpdateUnitPriceOnDoc", UpdateUnitPriceOnDoc)
            info.AddValue("UpdateUnitPriceOnSalesQuotations", UpdateUnitPriceOnSalesQuotations)
            info.AddValue("UpdateUnitPriceOnSalesOrders", UpdateUnitPriceOnSalesOrders)
            info.AddValue("UpdateUnitPriceOnPurchaseQuotations", UpdateUnitPriceOnPurchaseQuotations)
            info.AddValue("UpdateUnitPriceOnPurchaseOrders", UpdateUnitPriceOnPurchaseOrders)
            info.AddValue("UnitPriceSalesDocumentToUpdate", UnitPriceSalesDocumentToUpdate)
            info.AddValue("UnitPricePurchaseDocumentToUpdate", UnitPricePurchaseDocumentToUpdate)
            info.AddValue("UnitPriceListSalesDoc", UnitPriceListSalesDoc)
            info.AddValue("UnitPriceListPurDoc", UnitPriceListPurDoc)
            info.AddValue("UnitPriceListSalesDocQueryMode", UnitPriceListSalesDocQueryMode)
            info.AddValue("UnitPriceListPurDocQueryMode", UnitPriceListPurDocQueryMode)
            info.AddValue("UnitPriceListSalesDocQuery", UnitPriceListSalesDocQuery)
            info.AddValue("UnitPriceListPurDocQuery", UnitPriceListPurDocQuery)
            info.AddValue("UpdateZULots", UpdateZULots)
            info.AddValue("ListLotsParams", ListLotsParams)
            info.AddValue("Lots_Do_Precalcul", Lots_Do_Precalcul)
            info.AddValue("Lots_Precalcul", Lots_Precalcul)
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
