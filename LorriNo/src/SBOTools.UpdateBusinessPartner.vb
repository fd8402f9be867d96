Imports System.IO

Partial Public Class SBOTools

#Region "Variables"


    'variables globales 

#End Region

    ''' <summary>
    ''' Copies pBP1 onto pBP2 in several saves. Failures return silently and are reported through
    ''' LastErrorNum = -1 and LastErrorString.
    ''' </summary>
    Public Shared Sub UpdateBusinessPartner_Sequential(ByRef pBP1 As SAPquadaTec.BusinessPartners, ByRef pBP2 As SAPquadaTec.BusinessPartners, Optional ByRef exclusions As Collections.ArrayList = Nothing, Optional ByRef ofileLog As StreamWriter = Nothing, Optional ByVal linkedObjectListSource As Collections.Hashtable = Nothing, Optional ByVal linkedObjectListDest As Collections.Hashtable = Nothing)

        Try

            Dim Dummy As Object = New Object
            Dim entity As String = "BusinessPartners"
            ' Kept before any save and used as the key for every reload.
            Dim Partner As String = pBP2.CardCode
            Dim PartnerSrc As String = pBP1.CardCode
            Dim StartTime As DateTime = Now
            Dim GlobalStartTime As DateTime = Now


            Dim FieldsToUpdate As New Collections.ArrayList
            ' Copied so that additions never change the caller's list.
            If Not exclusions Is Nothing Then FieldsToUpdate = New Collections.ArrayList(exclusions)

            LastErrorSource = "UpdateBusinessPartner_Sequential"

            ' The partner type is saved first and on its own, and the record is reloaded before
            ' any sub-object is copied.
            If pBP1.CardType <> pBP2.CardType Then
                pBP2.CardType = pBP1.CardType
                If pBP2.Update <> 0 Then
                    LastErrorNum = -1
                    LastErrorString = "Echec de la mise à jour du type du partenaire"
                    Exit Sub
                Else
                    If Not pBP2.GetByKey(Partner) Then
                        LastErrorNum = -1
                        LastErrorString = "Echec de la recherche du partenaire " & Partner
                        Exit Sub
                    End If
                End If
            End If


            StartTime = Now

            '####################################################################################"
            'traitement des sous objets/collections
            Dim sboObjectRef As Type = Type.GetType("SAPquadaTec." & entity & ",Interop.SAPquadaTec", False, True)
            ' Only SAPquadaTec sub-object properties of IBusinessPartners are kept here. Bo* and
            ' *Enum types, exclusions, Browser and UserFields are skipped. BPBankAccounts is
            ' handled after the loop.
            For Each subObject As Reflection.PropertyInfo In sboObjectRef.GetInterface("I" & entity).GetProperties
                If subObject.PropertyType.ToString.StartsWith("SAPquadaTec") AndAlso _
                   Not subObject.PropertyType.ToString.StartsWith("SAPquadaTec.Bo") AndAlso _
                   Not subObject.PropertyType.ToString.EndsWith("Enum") AndAlso (exclusions Is Nothing OrElse Not exclusions.Contains(subObject.Name)) And Not subObject.Name = "Browser" And Not subObject.Name = "BPBankAccounts" And subObject.Name <> "UserFields" Then


                    ' Reset for each sub-object so that a value left over from an earlier step
                    ' does not block this save.
                    LastErrorNum = 0
                    ' Any exception in this block sets LastErrorNum. The save below still runs unless
                    ' LastErrorNum is no longer 0.
                    Try
                        ' The name is recorded before copying, so the final parent copy skips this
                        ' property even if the copy below throws.
                        FieldsToUpdate.Add(subObject.Name)
                        Dim oSubObject1 As Object = sboObjectRef.GetInterface("I" & entity).GetProperty(subObject.Name).GetValue(pBP1, Nothing)
                        Dim oSubObject2 As Object = sboObjectRef.GetInterface("I" & entity).GetProperty(subObject.Name).GetValue(pBP2, Nothing)
                        ' Strips the "SAPquadaTec." prefix, for example
                        ' "SAPquadaTec.ContactEmployees" becomes "ContactEmployees".
                        UpdateSboObjectFromAnother(oSubObject1, oSubObject2, subObject.PropertyType.ToString.Substring("SAPquadaTec.".Length), exclusions, ofileLog, False, linkedObjectListSource, linkedObjectListDest)

                        Select Case subObject.Name

                            Case "ContactEmployees"

                                'on ajuste la ligne par défaut de la BP2 
                                pBP2.ContactPerson = pBP1.ContactPerson
                                pBP1.ContactEmployees.SetCurrentLine(0)
                                'Si la BP1 (modèle) a moins de lignes que la BP2 (cible) alors 
                                If pBP1.ContactEmployees.Count < pBP2.ContactEmployees.Count Or pBP1.ContactEmployees.Name = "" Then
                                    'si la SBO est HANNA, elle ne peut rien supprimer donc inutile d'essayer

                                    If SBOcomp.Version <= 800200 Then Exit Select
                                    'si la BP1 a une seule ligne, c'est que j'ai ajouté lors de la création le titre de la BP
                                    'alors dans ce cas plutot que de supprimer ce titre on met la ligne 0 à blanc

                                    Dim i As Integer = pBP1.ContactEmployees.Count - 1
                                    ' Deletes the target's last line until its count matches the
                                    ' source's. For example, with 2 source lines and 5 target
                                    ' lines, 3 lines are deleted.
                                    While i <> pBP2.ContactEmployees.Count - 1

                                        pBP2.ContactEmployees.SetCurrentLine(pBP2.ContactEmployees.Count - 1)
                                        pBP2.ContactEmployees.Delete()

                                    End While

                                    pBP1.ContactEmployees.SetCurrentLine(0)
                                    If pBP1.ContactEmployees.Name = "" Then
                                        pBP2.ContactEmployees.SetCurrentLine(0)
                                        pBP2.ContactEmployees.Delete()

                                    End If
                                End If

                            Case "Addresses"


                                'Si la BP1 (modèle) a moins de lignes que la BP2 (cible) alors 

                                pBP2.ShipToDefault = pBP1.ShipToDefault
                                pBP2.BilltoDefault = pBP1.BilltoDefault
                                pBP1.Addresses.SetCurrentLine(0)
                                If pBP1.Addresses.Count < pBP2.Addresses.Count Or pBP1.Addresses.AddressName = "" Then
                                    'si la SBO est HANNA, elle ne peut rien supprimer donc inutile d'essayer

                                    If SBOcomp.Version <= 800200 Then Exit Select

                                    'si la BP1 a une seule ligne, c'est que j'ai ajouté lors de la création le titre de la BP
                                    'alors dans ce cas plutot que de supprimer ce titre on met la ligne 0 à blanc
                                    Dim i As Integer = pBP1.Addresses.Count - 1
                                    While i <> pBP2.Addresses.Count - 1

                                        pBP2.Addresses.SetCurrentLine(pBP2.Addresses.Count - 1)
                                        pBP2.Addresses.Delete()

                                    End While

                                    pBP1.Addresses.SetCurrentLine(0)
                                    If pBP1.Addresses.AddressName = "" Then
                                        pBP2.Addresses.SetCurrentLine(0)
                                        pBP2.Addresses.Delete()

                                    End If
                                End If


                            Case "BPPaymentMethods"

                                pBP2.PeymentMethodCode = pBP1.PeymentMethodCode
                                pBP2.PaymentBlock = pBP1.PaymentBlock
                                pBP2.PaymentBlockDescription = pBP1.PaymentBlockDescription

                        End Select

                    Catch errObjEx As Exception
                        LastErrorNum = -1
                        LastErrorString = "Echec de la copie du sous objet " & subObject.Name & " : " & errObjEx.Message
                    End Try


                    If LastErrorNum = 0 Then

                        CleanBP(pBP2)

                        StartTime = Now
                        ' Each sub-object is saved on its own, then the record is reloaded so the
                        ' next one starts from the stored state. A failure stops here, and
                        ' sub-objects saved before it stay saved.
                        If pBP2.Update <> 0 Then
                            LastErrorNum = -1
                            LastErrorString = "Echec de la mise à jour du sous objet " & subObject.PropertyType.ToString.Substring("SAPquadaTec.".Length)
                            Exit Sub
                        Else
                            StartTime = Now
                            If Not pBP2.GetByKey(Partner) Then
                                LastErrorNum = -1
                                LastErrorString = "Echec de la recherche du partenaire " & Partner
                                Exit Sub
                            End If
                        End If
                    Else
                        Exit Sub
                    End If


                    StartTime = Now
                End If

            Next
            '################################################################"

            'cas particulier des banques : pas de PATCH possible car ni clé primaire, ni rowsNum

            If exclusions Is Nothing OrElse Not exclusions.Contains("BPBankAccounts") Then
                'debut du bloc

                For i As Integer = 1 To pBP1.BPBankAccounts.Count
                    UpdateSboObjectFromAnother(pBP1.BPBankAccounts, pBP2.BPBankAccounts, "BPBankAccounts", exclusions, ofileLog, True, linkedObjectListSource, linkedObjectListDest)
                    pBP2.DefaultBankCode = pBP2.BPBankAccounts.BankCode
                    ' The bank line is tied to the target's CardCode, not the source's.
                    pBP2.BPBankAccounts.BPCode = pBP2.CardCode
                    pBP2.DefaultBranch = pBP2.BPBankAccounts.Branch
                    pBP2.BankCountry = pBP2.BPBankAccounts.Country
                    pBP2.DefaultAccount = pBP2.BPBankAccounts.AccountNo

                    'fin du bloc

                    CleanBP(pBP2)

                    If pBP2.Update <> 0 Then
                        LastErrorNum = -1
                        LastErrorString = "Echec de la mise à jour du sous objet BPBankAccounts"
                        Exit Sub
                    Else
                        If Not pBP2.GetByKey(Partner) Then
                            LastErrorNum = -1
                            LastErrorString = "Echec de la recherche du partenaire " & Partner
                            Exit Sub
                        End If
                    End If

                    StartTime = Now
                Next
            End If
            '#####################################################################################

            FieldsToUpdate.Insert(0, "BPBankAccounts")

            'traitement de l'objet parent
            UpdateSboObjectFromAnother(pBP1, pBP2, entity, FieldsToUpdate, ofileLog, False, linkedObjectListSource, linkedObjectListDest)

            CleanBP(pBP2)

            ' The final save is not followed by a reload.
            If pBP2.Update <> 0 Then
                LastErrorNum = -1
                LastErrorString = "Echec de la mise à jour des membres de " & pBP2.CardCode
                Exit Sub
            End If

        Catch Excep As Exception
            LastErrorNum = -1
            LastErrorString = "Une exception s'est produite lors de la copie : " & Excep.Message
            ' Replaces the method name set earlier.
            LastErrorSource = Excep.StackTrace

        End Try
    End Sub


End Class
