' Holds SBOTools helpers and constant tables. DebugHelper.TestRefCount creates a temporary user
' field on ORDR if it is missing, looks up its field ID in CUFD, reloads the field by that ID and
' removes it. Any failure along that path releases the COM object and rethrows the error.
' ObjectIDs, MenuStrings and FormStrings only group named constants for business object type
' codes, menu UIDs and form type strings, so callers can write names instead of bare numbers.
Imports System
Partial Public Class SBOTools
    Public Class DebugHelper
        ''' <summary>
        ''' pTag is only placed in the error messages, so a caller can tell which call site failed
        ''' when this is run several times.
        ''' </summary>
        Public Shared Sub TestRefCount(Optional ByVal pTag As String = "")

            ' One UserFieldsMD object does both jobs: it first describes the field to create, then
            ' GetByKey reloads it for removal.
            Dim oUDF As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)

            Try
                ' Creation is skipped when the field already exists, for example after an earlier
                ' run stopped before removal, so the removal steps still run.
                If Not UDFExists("ORDR", "OPT1_SBOT_TSTZU") Then
                    oUDF.TableName = "ORDR"
                    oUDF.Name = "OPT1_SBOT_TSTZU"
                    oUDF.Description = "ZU test temporaire"
                    ' Size 1 holds one character, which is enough for the valid values "Y" and
                    ' "N".
                    oUDF.Size = 1
                    oUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
                    oUDF.ValidValues.Value = "Y"
                    oUDF.ValidValues.Description = "Oui"
                    ' ValidValues.Add() commits the "Y" line and opens a new line, so the "N"
                    ' values set next fill a second entry.
                    oUDF.ValidValues.Add()
                    oUDF.ValidValues.Value = "N"
                    oUDF.ValidValues.Description = "Non"
                    oUDF.Mandatory = SAPquadaTec.BoYesNoEnum.tYES
                    oUDF.DefaultValue = "Y"

                    ' Add() returns 0 on success; any other code is turned into an exception
                    ' carrying SBOcomp.GetLastErrorDescription.
                    If oUDF.Add() <> 0 Then
                        Throw New Exception("Creation ZU test impossible" & " (" & pTag & ") : " & SBOcomp.GetLastErrorDescription)
                    End If
                End If

                ' The SQL alias is the field name without the "U_" prefix, and FieldID is the key
                ' GetByKey needs together with the table name.
                Dim xZU As String = GetSelect("SELECT FieldID FROM CUFD WHERE TableID='ORDR' AND AliasID='OPT1_SBOT_TSTZU'")

                ' An empty result is treated as "field not found", which also covers a creation
                ' that appeared to succeed but left no CUFD row.
                If xZU = "" Then
                    Throw New Exception("Suppression ZU test impossible" & " (" & pTag & ") : " & "ZU introuvable")
                End If

                ' A False result from GetByKey means the field could not be loaded, which is
                ' reported as a separate error from a failed Remove.
                If oUDF.GetByKey("ORDR", xZU) Then
                    If oUDF.Remove() <> 0 Then
                        Throw New Exception("Suppression ZU test impossible" & " (" & pTag & ") : " & SBOcomp.GetLastErrorDescription)
                    End If
                Else
                    Throw New Exception("Suppression ZU test impossible" & " (" & pTag & ") : chargement ZU impossible")
                End If

            Catch ex As Exception
                ' The COM object is released here so that a failed run does not keep the SDK
                ' object alive.
                If System.Runtime.InteropServices.Marshal.IsComObject(oUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUDF)

                ' A bare Throw rethrows the caught exception with its original stack trace.
                Throw

            End Try
        End Sub
    End Class


    ''' <summary>
    ''' Définition de l'objet que l'on souhaite gérer.<br />
    ''' Attention, ces éléments définissent directement des variables, et donc paramètres comme noms de variables 
    ''' </summary>
    Public Structure ObjectIDs
        ''' <summary>
        ''' These numbers are business object type codes. The FormStrings comments tie them to
        ''' forms, for example BCClient 17 with form 139.
        ''' </summary>
        Const FactureClient = 13
        Const AvoirClient = 14
        Const BLClient = 15
        Const RetourClient = 16
        Const BCClient = 17
        Const FactureFournisseur = 18
        Const AvoirFournisseur = 19
        Const BLFournisseur = 20
        Const RetourFournisseur = 21
        Const BCFournisseur = 22
        Const Devis = 23
        Const EntreeStock = 59
        Const SortieStock = 60
        Const TransfertStock = 67

        ''' <summary>
        ''' A VB Structure must declare at least one instance field, so this field lets a structure
        ''' made only of constants compile.
        ''' </summary>
        Public EnumNew As String
    End Structure

    ''' <summary>
    ''' Menu UIDs are stored as strings because the UI menu IDs are compared as text.
    ''' </summary>
    Public Structure MenuStrings
        ' Menu SAP ROOT SAP Business One =43520
        Const MenuRoot As String = "43520"
        Const MenuEquipementClient As String = "3591"
        Const MenuContratDeService As String = "3585"
        ' Liste sous le menu racine
        Const MenuCherche As String = "1281"
        Const MenuNouveau As String = "1282"

        Const MenuSuivant As String = "1288" '   Menu suivant (Flèche de bas)
        Const MenuPrecedent As String = "1289" ' Menu précédent (Flèche de haut)
        Const MenuPremier As String = "1290" '   Menu premier (Double Flèche de bas)
        Const MenuDernier As String = "1291" '   Menu dernier (Double Flèche de haut)
        Const MenuActualiser As String = "1304" ' Menu rafraichir
        Const MenuImpressionDocumentsVentes As String = "2058"

        Const MenuDefinition As String = "43525"
        Const MenuDevis As String = "2049"
        Const MenuVente As String = "2048"
        Const MenuAchats As String = "2304"
        Const MenuProduction As String = "4352"

        Const MenuFacture As String = "2053"

        Const MenuAddOn As String = "43523"

        Const MenuCancel As String = "1284" 'Annuler
        Const MenuClose As String = "1286" 'Fermer
        Const MenuSupprimerLigne As String = "1293" 'Supprimer la ligne
        Const MenuAjouterLigne As String = "1292" 'Ajouter une ligne
        Const MenuDuppliquerLigne As String = "1294" 'Dupliquer une ligne
        Const MenuDupliquer As String = "1287" 'Dupliquer
        Const MenuSupprimer As String = "1283" 'Supprimer
        Const MenuRestaurerColonne As String = "1297" 'Restaurer la colonne
        Const MenuAdapterColonne As String = "1300" 'Adapter la colonne

        ''' <summary>
        ''' Required instance field, as in ObjectIDs.
        ''' </summary>
        Public EnumNew As String
    End Structure

    ''' <summary>
    ''' Form type identifiers, kept as strings for comparison with a form's type. The numbers in
    ''' brackets in the comments are the matching ObjectIDs codes.
    ''' </summary>
    Public Structure FormStrings
        Const FormFacture As String = "133"
        ' formulaire de BP
        Const FormFichePartenaire As String = "134"
        'Formulaire de client bon de commande (17)
        Const FormBCClient As String = "139"
        'Formulaire de livraison client (15)
        Const FormBLClient As String = "140"
        'Formulaire de facture de fournisseur
        Const FormFactureFournisseur As String = "141"
        'Formulaire de bon de commande fournisseur
        Const FormBCFournisseur As String = "142"
        'Formulaire de bon de livraison fournisseur
        Const FormBLFournisseur As String = "143"
        ' formulaire de devis
        Const FormDevis As String = "149"
        Const FormArticle As String = "150"
        ' Avoir client
        Const FormAvoirClient As String = "179"
        ' Retour client
        Const FormRetourClient As String = "180"
        ' Avoir fournisseur
        Const FormAvoirFournisseur As String = "181"
        ' Retour fournisseur
        Const FormRetourFournisseur As String = "182"

        ''' <summary>
        ''' Some form types are long numbers, so every entry stays a string rather than an Integer.
        ''' </summary>
        Const FormDevisAchat As String = "540000988"
        Const FormAppelClient As String = "60110"
        Const FormPaiementComptant As String = "60090"
        Const FormFacturePrePaiementClient As String = "60091"
        Const FormFacturePrePaiementFournisseur As String = "60092"
        Const FormContratDeService As String = "60126"
        Const FormFicheEquipementClient As String = "60150"

        Const FormTraduction As String = "60422"
        Const FormDetailLot As String = "65053"
        Const FormActivite As String = "651"
        Const FormFactureAcompteClient As String = "65300"
        Const FormFactureAcompteFournisseur As String = "65301"
        Const FormDemandeAcompteClient As String = "65308"
        Const FormDemandeAcompteFournisseur As String = "65309"

        Const FormSortieDeStock As String = "720"
        Const FormEntreeDeStock As String = "721"

        Const FormTransfertDeStock As String = "940"


        Const FormOrdreProduction As String = "65211"
        Const FormDemandeAchat As String = "1470000200"

        ''' <summary>
        ''' Required instance field, as in ObjectIDs.
        ''' </summary>
        Public EnumNew As String
    End Structure

End Class
