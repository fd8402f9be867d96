Imports System.Globalization

Imports RcTools = ObsaTix.Objets

Partial Public Class SBOTools

#Region "Fonctions tierces"


#Region "Action SBO-Val, SBO-Str (reprise des ACT SBO-Val et SBO-Str"
    'localisations possibles

    'SBO-France                French_France	            1036
    'SBO - USA                 English_United_States	    1033
    'SBO - Turkey              Turkish_Turkey	            1055

    Public Overloads Shared Function SBOVal(ByVal pStr As String) As Double  'Version CONFIGLESS de la fct SBOVal
        Static SBOcompSepMilClean As Boolean = False
        Static SBOSepMil As String = ""
        Static SBOSepDec As String = ""

        Static SBOcompHasSepMil As Boolean = False
        Static SBOcompDecSepPoint As Boolean = False
        Static SBOcompDB As String = ""
        Dim Rs As SAPquadaTec.Recordset

        'Séparateurs relus à chaque changement de base société
        If Not SBOcompSepMilClean OrElse SBOcompDB <> SBOcomp.CompanyDB Then
            Rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            Rs.DoQuery("SELECT ""ThousSep"", ""DecSep"" FROM ""OADM""")

            If Not Rs.EoF Then
                SBOSepMil = Rs.Fields.Item("ThousSep").Value
                SBOSepDec = Rs.Fields.Item("DecSep").Value
            End If

            SBOcompHasSepMil = (SBOSepMil <> "" AndAlso SBOSepMil <> " ")

            SBOcompDecSepPoint = (SBOSepDec <> ".")

            SBOcompSepMilClean = True
            SBOcompDB = SBOcomp.CompanyDB


            If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)
        End If

        If Not SBOcompHasSepMil Then
            If Not SBOcompDecSepPoint Then
                'FR - EN - Vbs = Vbc = Vb = non renseigné = .
                Return Val(pStr)
            Else
                'FR - US - Vbs = Vbc = Vb por l'Inglès = .
                Return Val(pStr.Replace(SBOSepDec, "."))
            End If
        Else
            If SBOcompDecSepPoint Then
                'TR - Vb = . Vbs = Vbc = ,
                Return Val(pStr.Replace(SBOSepMil, "").Replace(SBOSepDec, "."))
            Else
                Return Val(pStr.Replace(SBOSepMil, ""))
            End If
        End If

    End Function

    Public Overloads Shared Function SBOStr(ByVal pVal As Double) As String
        Static SBOcompClean As Boolean = False
        Static SBOcompDecSep As String = ""
        Static SBOcompDecSepPoint As Boolean = False
        Static US_CultureInfo As System.Globalization.CultureInfo = Nothing
        Static SBOcompDB As String = ""
        Dim rs As SAPquadaTec.Recordset

        'Séparateur relu à chaque changement de base société
        If Not SBOcompClean OrElse SBOcompDB <> SBOcomp.CompanyDB Then
            rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            rs.DoQuery("SELECT ""DecSep"" FROM ""OADM""")

            If Not rs.EoF Then
                SBOcompDecSep = rs.Fields.Item("DecSep").Value
            End If

            SBOcompDecSepPoint = (SBOcompDecSep <> ".")

            SBOcompClean = True
            SBOcompDB = SBOcomp.CompanyDB

            If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)

            US_CultureInfo = CultureInfo.InvariantCulture.Clone()
            US_CultureInfo.NumberFormat.NumberDecimalSeparator = "."
        End If

        If SBOcompDecSepPoint Then
            'TR - Vb = . Vbs = Vbc = ,
            Return CStr(pVal.ToString("0." & New String("#"c, 339), US_CultureInfo)).Replace(".", SBOcompDecSep).Trim
        Else
            Return CStr(pVal.ToString("0." & New String("#"c, 339), US_CultureInfo))
        End If
    End Function


#End Region


#Region "Nettoyage Combo"
    Public Shared Sub ClearComboBox(ByVal pComboBox As SAPbouiCOM.ComboBox)
        _ClearCombo(pComboBox)
    End Sub
    Public Shared Sub ClearComboBoxColumn(ByVal pComboBox As SAPbouiCOM.ComboBoxColumn)
        _ClearCombo(pComboBox)
    End Sub
    Public Shared Sub ClearButtonCombo(ByVal pButtonCombo As SAPbouiCOM.ButtonCombo)
        _ClearCombo(pButtonCombo)
    End Sub

    Private Shared Sub _ClearCombo(ByVal pCombo As Object)
        Dim i As Int64
        Dim validvalues As Object
        validvalues = pCombo.ValidValues

        For i = validvalues.Count - 1 To 0 Step -1
            validvalues.Remove(0, SAPbouiCOM.BoSearchKey.psk_Index)
        Next

        validvalues = Nothing
    End Sub
#End Region

#Region "SBO GET VALUE"
    ''' <summary>
    ''' Retourne le code de série par défaut pour une création de document
    ''' </summary>
    ''' <param name="TypeDoc">Type de document concerné selon la valeur de la nomenclature SAP</param>
    ''' <returns>Code de série par défaut</returns>
    ''' <remarks>Si vous avez toujours testé uniquement le nombre de série, vous êtes fénéantes et donc vous n'avez que ce que vous méritez</remarks>
    Public Shared Function GetDefaultSerie(ByVal TypeDoc As SAPquadaTec.BoObjectTypes) As Integer
        Dim oSeriesService As SAPquadaTec.SeriesService
        Dim oSeries As SAPquadaTec.Series
        Dim oDocumentTypeParams As SAPquadaTec.DocumentTypeParams

        oSeriesService = SBOcomp.GetCompanyService.GetBusinessService(SAPquadaTec.ServiceTypes.SeriesService)
        oSeries = oSeriesService.GetDataInterface(SAPquadaTec.SeriesServiceDataInterfaces.ssdiSeries)
        oDocumentTypeParams = oSeriesService.GetDataInterface(SAPquadaTec.SeriesServiceDataInterfaces.ssdiDocumentTypeParams)
        oDocumentTypeParams.Document = TypeDoc

        oSeries = oSeriesService.GetDefaultSeries(oDocumentTypeParams)
        Return oSeries.Series

    End Function
    Public Shared Function GetIntituleSerie(ByVal pSerieNum As Integer, Optional ByVal pObjectType As SAPquadaTec.BoObjectTypes = -1) As String
        Dim Rs As SAPquadaTec.Recordset

        Rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        If pObjectType = -1 Then
            Rs.DoQuery("SELECT ""SeriesName"" FROM ""NNM1"" WHERE ""Series""=" & pSerieNum.ToString)
        Else
            Rs.DoQuery("SELECT ""SeriesName"" FROM ""NNM1"" WHERE ""ObjectCode""=" & CInt(pObjectType).ToString & " AND ""Series""=" & pSerieNum.ToString)
        End If


        If Rs.EoF Then
            GetIntituleSerie = "N/A"
        Else
            GetIntituleSerie = Rs.Fields.Item("SeriesName").Value
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)
    End Function

    ''' <summary>
    ''' Retourne le code de l'unité correspondant au Display
    ''' </summary>
    ''' <param name="pStrUnite">Affichage de l'unité sous forme de chaine</param>
    ''' <param name="pLike">Indique si une recherche like doit être utilisée</param>
    ''' <returns>Code de l'unité</returns>
    ''' <remarks>-1 est retourné si aucune unité ne correspond</remarks>
    Public Shared Function GetUnitCode(ByVal pStrUnite As String, Optional ByVal pLike As Boolean = False) As Integer
        Dim Rs As SAPquadaTec.Recordset

        Rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        If pLike Then
            Rs.DoQuery("SELECT ""UnitCode"" FROM ""OWGT"" WHERE ""UnitDisply"" LIKE '" & pStrUnite.Replace("'", "''") & "'")
        Else
            Rs.DoQuery("SELECT ""UnitCode"" FROM ""OWGT"" WHERE ""UnitDisply""='" & pStrUnite.Replace("'", "''") & "'")
        End If


        If Rs.EoF Then
            GetUnitCode = -1
        Else
            GetUnitCode = Rs.Fields.Item("UnitCode").Value
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)
    End Function


    ''' <summary>
    ''' Permet de connaitre le ListNum d'un tarif à partir de son code
    ''' </summary>
    ''' <param name="pIntitule">Intitule du tarif</param>
    ''' <param name="pLike">Indique si nous devons utilisé un like</param>
    ''' <returns>Code du tarif si trouvé, sinon -1</returns>
    ''' <remarks>Si l'intitulé ne renvoi aucun résultat, le système retourne -1.</remarks>
    Public Shared Function GetListNum(ByVal pIntitule As String, Optional pLike As Boolean = False) As Integer
        Dim Rs As SAPquadaTec.Recordset

        Rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        If pLike Then
            Rs.DoQuery("SELECT ""ListNum"" FROM ""OPLN"" WHERE ""ListName"" LIKE '" & RcTools.StrClean(pIntitule, False) & "'")
        Else
            Rs.DoQuery("SELECT ""ListNum"" FROM ""OPLN"" WHERE ""ListName"" = '" & RcTools.StrClean(pIntitule, False) & "'")
        End If

        If Not Rs.EoF Then
            GetListNum = Rs.Fields.Item(0).Value - 1
        Else
            GetListNum = -1
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)
    End Function
    Public Shared Function GetItemPrice(ByVal pItemCode As String,
                                        Optional pCardCode As String = "",
                                        Optional pQte As Double = 0.0,
                                        Optional pDateTransaction As Date = Nothing
        ) As Object
        Dim RetVal As Object
        Dim oSBObob As SAPquadaTec.SBObob
        Dim Rs As SAPquadaTec.Recordset
        oSBObob = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoBridge)

        Rs = oSBObob.GetItemPrice(pCardCode, pItemCode, pQte, pDateTransaction)

        RetVal = Rs.Fields.Item(0).Value

        If System.Runtime.InteropServices.Marshal.IsComObject(oSBObob) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSBObob)
        If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)

        Return RetVal
    End Function

    Public Shared Function GetItemDevise(ByVal pItemCode As String,
                                         Optional pCardCode As String = "",
                                         Optional pQte As Double = 0.0,
                                         Optional pDateTransaction As Date = Nothing
        ) As Object
        Dim RetVal As Object
        Dim oSBObob As SAPquadaTec.SBObob
        Dim Rs As SAPquadaTec.Recordset
        oSBObob = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoBridge)

        Rs = oSBObob.GetItemPrice(pCardCode, pItemCode, pQte, pDateTransaction)

        RetVal = Rs.Fields.Item(1).Value

        If System.Runtime.InteropServices.Marshal.IsComObject(oSBObob) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSBObob)
        If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)

        Return RetVal
    End Function

#End Region

#Region "Info Contrat de maintenance"
    Public Function GetInstallLocationContrat(pContractID As Integer) As String
        Dim Rs As SAPquadaTec.Recordset

        Rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        Rs.DoQuery("SELECT ""instLction"" FROM ""CTR1"" INNER JOIN ""OINS"" ON OINS.""insID""=CTR1.""InsID"" WHERE ""CTR1"".""ContractID""=" & pContractID.ToString)

        If Rs.EoF Then
            GetInstallLocationContrat = ""
        Else
            GetInstallLocationContrat = Rs.Fields.Item(0).Value
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)
    End Function
#End Region

#Region "Infos Partenaires"

    Public Function GetCardName(pCardCode As String) As String
        Dim Rs As SAPquadaTec.Recordset

        Rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        Rs.DoQuery("SELECT ""CardName"" FROM ""OCRD"" WHERE ""CardCode""='" & RcTools.StrClean(pCardCode, False) & "'")

        If Rs.EoF Then
            GetCardName = ""
        Else
            GetCardName = Rs.Fields.Item(0).Value
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)
    End Function

#End Region

    Public Shared Function GetSelectFromWhere(ByVal pRequestField As String, ByVal pTable As String, ByVal pKeyField As String, ByVal pValueKey As String) As String
        Dim Rs As SAPquadaTec.Recordset

        Rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        Rs.DoQuery("SELECT " & pRequestField & " FROM " & pTable & " WHERE " & pKeyField & "=" & pValueKey)

        If Rs.EoF Then
            GetSelectFromWhere = ""
        Else
            GetSelectFromWhere = Rs.Fields.Item(0).Value.ToString
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)

    End Function

    Public Shared Function GetSelect(ByVal pReqSql As String) As String
        Dim Rs As SAPquadaTec.Recordset

        Rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        Try
            Rs.DoQuery(pReqSql)

            If Rs.EoF Then
                GetSelect = ""
            Else
                GetSelect = Rs.Fields.Item(0).Value.ToString()
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)
        Catch ex As Exception
            If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)
            Throw
        End Try
    End Function

    Public Shared Sub SQLExec(ByVal pReqSql As String)
        Dim Rs As SAPquadaTec.Recordset

        Rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        Rs.DoQuery(pReqSql)
        If System.Runtime.InteropServices.Marshal.IsComObject(Rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Rs)
    End Sub

#Region "Date - Heure Tools"
    Public Shared Function DStr2Date(pStr As String) As Date
        Dim dDate As Date
        If pStr.Length > 6 Then
            dDate = New Date(pStr.Substring(0, 4), pStr.Substring(4, 2), pStr.Substring(6))
            Return dDate
        Else
            Return Nothing
        End If

    End Function

    Public Shared Function TStr2Time(pStr As String) As Date
        Return CDate(pStr)
    End Function

    Public Shared Function Int2StrTime(pTime As Integer) As String
        Return Format(pTime / 100, "0.00").Replace(".", ":").Replace(",", ":").Trim()
    End Function

    Public Shared Function Date2Str(pDate As Date) As String
        Return Format(pDate, "yyyyMMdd")
    End Function
#End Region

#Region "Recherche 2 SQL"
    ''' <summary>
    ''' Prépare une chaine de recherche à un traitement SQL
    ''' </summary>
    ''' <param name="pStrRecherche">Chaine saisie par l'utilisateur</param>
    ''' <param name="pAutoStrClean">Autorise utilisation de StrClean()</param>
    ''' <param name="pAutoStartWith">Complète saisie automatique par %</param>
    ''' <returns>Chaine formatée pour recherche SQL</returns>
    ''' <remarks>
    ''' Transformation automatique de l'astérisque en pourcent, 
    ''' remplacement des % et _ entrés par l'utilisateur par [%] ou [_] pour autoriser une recherche précises sur les codes incluant le caractère pourcent ou underline (celui-ci était particulièrement préçcupant)
    ''' </remarks>
    Public Shared Function Recherche2SQL(pStrRecherche As String, pAutoStrClean As Boolean, pAutoStartWith As Boolean) As String

        Recherche2SQL = pStrRecherche.Replace("%", "[%]").Replace("_", "[_]").Replace("*", "%")

        If pAutoStartWith Then
            If Not Recherche2SQL.EndsWith("%") Then
                Recherche2SQL &= "%"
            End If
        ElseIf Recherche2SQL.StartsWith("%") AndAlso Not Recherche2SQL.EndsWith("%") Then
            Recherche2SQL &= "%"
        End If

        If pAutoStrClean Then
            Recherche2SQL = RcTools.StrClean(Recherche2SQL, False)
        End If

    End Function

    Public Shared Recherche2SQL_DefaultAutoStartWith As Boolean
    Public Shared Recherche2SQL_DefaultAutoStrClean As Boolean

    ''' <summary>
    ''' Prépare une chaine de recherche à un traitement SQL
    ''' </summary>
    ''' <param name="pStrRecherche">Chaine saisie par l'utilisateur</param>
    ''' <param name="pAutoStrClean">Autorise utilisation de StrClean()</param>
    ''' <returns>Chaine formatée pour recherche SQL</returns>
    ''' <remarks>
    ''' Transformation automatique de l'astérisque en pourcent, 
    ''' remplacement des % et _ entrés par l'utilisateur par [%] ou [_] pour autoriser une recherche précises sur les codes incluant le caractère pourcent ou underline (celui-ci était particulièrement préçcupant)
    ''' </remarks>
    Public Shared Function Recherche2SQL(pStrRecherche As String, pAutoStrClean As Boolean) As String
        Return Recherche2SQL(pStrRecherche, pAutoStrClean, Recherche2SQL_DefaultAutoStartWith)

    End Function

    ''' <summary>
    ''' Prépare une chaine de recherche à un traitement SQL
    ''' </summary>
    ''' <param name="pStrRecherche">Chaine saisie par l'utilisateur</param>
    ''' <returns>Chaine formatée pour recherche SQL</returns>
    ''' <remarks>
    ''' Transformation automatique de l'astérisque en pourcent, 
    ''' remplacement des % et _ entrés par l'utilisateur par [%] ou [_] pour autoriser une recherche précises sur les codes incluant le caractère pourcent ou underline (celui-ci était particulièrement préçcupant)
    ''' </remarks>
    Public Shared Function Recherche2SQL(pStrRecherche As String) As String
        Return Recherche2SQL(pStrRecherche, Recherche2SQL_DefaultAutoStrClean, Recherche2SQL_DefaultAutoStartWith)

    End Function

#End Region
    ''' <summary>
    ''' Force l'alignement à droite de toute les colonnes de type devise, prix, pourcentage ou quantité
    ''' </summary>
    ''' <param name="ZeGrid">Grille à traiter</param>
    Public Shared Sub SetRightJustifiedColumns(ByRef ZeGrid As SAPbouiCOM.Grid)
        Dim oDataColumn As SAPbouiCOM.DataColumn
        Dim i As Integer

        With ZeGrid.DataTable.Columns
            For i = 0 To .Count - 1
                oDataColumn = .Item(i)

                Select Case oDataColumn.Type
                    Case SAPbouiCOM.BoFieldsType.ft_Float, _
                    SAPbouiCOM.BoFieldsType.ft_Price, _
                    SAPbouiCOM.BoFieldsType.ft_Percent, _
                SAPbouiCOM.BoFieldsType.ft_Rate, _
                SAPbouiCOM.BoFieldsType.ft_Quantity, _
                SAPbouiCOM.BoFieldsType.ft_Measure, _
                SAPbouiCOM.BoFieldsType.ft_Sum, _
                SAPbouiCOM.BoFieldsType.ft_Integer
                        ZeGrid.Columns.Item(i).RightJustified = True
                End Select
            Next
        End With

    End Sub

#Region "Permission"
    Public Shared Function CheckAuth(ByVal PermKey As String, ByVal PermName As String, ByVal permType As SAPquadaTec.BoUPTOptions, Optional ByVal ParentPermKey As String = Nothing, Optional ByVal FormType As String = Nothing, Optional ByVal RenamePermIfDiff As Boolean = False) As Integer
        Dim oUserPermissionTree As SAPquadaTec.UserPermissionTree

        Dim errCode As Integer

        oUserPermissionTree = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserPermissionTree)

        If Not oUserPermissionTree.GetByKey(PermKey) Then
            oUserPermissionTree.PermissionID = PermKey
            oUserPermissionTree.Name = PermName
            If Not ParentPermKey Is Nothing Then
                oUserPermissionTree.ParentID = ParentPermKey
            End If
            If Not FormType Is Nothing Then
                oUserPermissionTree.UserPermissionForms.FormType = FormType
            End If
            oUserPermissionTree.Options = permType
            errCode = oUserPermissionTree.Add()
        ElseIf RenamePermIfDiff And Not oUserPermissionTree.Name = PermName Then
            oUserPermissionTree.Name = PermName
            errCode = oUserPermissionTree.Update()
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(oUserPermissionTree) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserPermissionTree)
        Return errCode
    End Function

    Public Shared Function RemoveAuth(ByVal PermKey As String) As Integer
        Dim oUserPermissionTree As SAPquadaTec.UserPermissionTree
        oUserPermissionTree = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserPermissionTree)

        If oUserPermissionTree.GetByKey(PermKey) Then
            RemoveAuth = oUserPermissionTree.Remove()
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(oUserPermissionTree) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserPermissionTree)
    End Function
#End Region
#End Region
End Class
