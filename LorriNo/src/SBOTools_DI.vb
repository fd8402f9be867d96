' Maps the four service contract statuses of the DI API to the integer codes the database actually
' stores, and caches them. GetEnumValueForStatut reads the row for the current B1 version from
' @OPT1_CTR_STATUS. When that row is missing, UpdateCtrStatuts rebuilds it by calling
' CheckEffectiveStatut once per status. Each call adds a throw-away contract inside a transaction,
' reads back the stored Status code and rolls the contract back. Because these probes need their
' own transactions, any transaction open at that moment is rolled back and the caller is told to
' restart.
Imports SAPbouiCOM
Imports ObsaTix
Imports ObsaTix.Objets

Partial Public Class SBOTools


    Partial Public Class DI


        Partial Public Class ServiceContracts

            Public Shared Function GetEnumValueForStatut(pRequiredStatus As SAPquadaTec.BoSvcContractStatus) As Integer
                ' Static locals keep the four codes for the life of the process; efSta = -1 means
                ' not loaded yet, so the table is read again on each call until a row for this
                ' version is found.
                Static efSta As Integer = -1, dtSta As Integer = -1, fzSta As Integer = -1, trmSta As Integer = -1
                Dim Tb As SAPquadaTec.Recordset
                If efSta = -1 Then
                    Tb = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                    Tb.DoQuery("SELECT * from ""@OPT1_CTR_STATUS"" where ""U_B1Version""='" & SBOcomp.Version.ToString & "' ")
                    ' la version de B1 change entre 2 traitements --> mise à jour systematique
                    If Tb.EoF Then
                        ' Rebuilding can throw after writing the row when a transaction was open;
                        ' the next call then finds the row.
                        Call UpdateCtrStatuts()
                    End If
                    Tb.DoQuery("SELECT * from ""@OPT1_CTR_STATUS"" where ""U_B1Version""='" & SBOcomp.Version.ToString & "' ")
                    ' If the row is still missing, all four codes stay -1, and that is the value
                    ' returned.
                    If Not Tb.EoF Then
                        dtSta = CInt(Tb.Fields.Item("U_DraftValue").Value)
                        fzSta = CInt(Tb.Fields.Item("U_FrozenValue").Value)
                        efSta = CInt(Tb.Fields.Item("U_ApprovedValue").Value)
                        trmSta = CInt(Tb.Fields.Item("U_TerminatedValue").Value)
                    End If
                    ' Releases the COM recordset right away instead of waiting for garbage
                    ' collection.
                    If System.Runtime.InteropServices.Marshal.IsComObject(Tb) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Tb)
                End If
                ' A status outside these four matches no Case, so the function returns the Integer
                ' default 0.
                Select Case pRequiredStatus
                    Case SAPquadaTec.BoSvcContractStatus.scs_Approved
                        Return efSta
                    Case SAPquadaTec.BoSvcContractStatus.scs_Draft
                        Return dtSta
                    Case SAPquadaTec.BoSvcContractStatus.scs_Frozen
                        Return fzSta
                    Case SAPquadaTec.BoSvcContractStatus.scs_Terminated
                        Return trmSta
                End Select
            End Function

            Private Shared Sub UpdateCtrStatuts()
                Dim sqlUpdate As String
                Dim trsIsActive As Boolean = False
                Dim DicStatut As New Dictionary(Of String, Integer)

                ' The probe contracts need StartTransaction, so an open transaction is first ended
                ' with a rollback; the caller's pending work is lost, which is why the sub throws
                ' at the end.
                If SBOcomp.InTransaction Then
                    trsIsActive = True
                    ' Through SBOTools.EndTransaction when it was opened by StartTransaction, so that its flag is reset too
                    If SBOTools.InTransaction Then SBOTools.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack) Else SBOcomp.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack)
                End If

                ' création des 4 statuts : approved/draft/frozen/terminated
                DicStatut.Add(CheckEffectiveStatut(SAPquadaTec.BoSvcContractStatus.scs_Approved), SAPquadaTec.BoSvcContractStatus.scs_Approved)
                ' Keys are the codes read back from OCTR and values are the enum numbers; Add
                ' throws if two statuses come back with the same code.
                DicStatut.Add(CheckEffectiveStatut(SAPquadaTec.BoSvcContractStatus.scs_Draft), SAPquadaTec.BoSvcContractStatus.scs_Draft)
                DicStatut.Add(CheckEffectiveStatut(SAPquadaTec.BoSvcContractStatus.scs_Frozen), SAPquadaTec.BoSvcContractStatus.scs_Frozen)
                DicStatut.Add(CheckEffectiveStatut(SAPquadaTec.BoSvcContractStatus.scs_Terminated), SAPquadaTec.BoSvcContractStatus.scs_Terminated)

                ' mise à jour de la table IXVINOR_..._CTR_STATUS
                SQLExec("DELETE FROM ""@OPT1_CTR_STATUS""")
                ' Deleting every row and then inserting Code 1 leaves exactly one row, which the
                ' following Update fills with the version and the codes.
                SQLExec("Insert into ""@OPT1_CTR_STATUS"" (""Code"", ""Name"") values ('1','1')")
                sqlUpdate = "Update ""@OPT1_CTR_STATUS"" set ""U_B1Version""='" & SBOcomp.Version.ToString & "' "
                ' Only the keys D, F, A and T set a column, and any other code is skipped; e.g.
                ' Draft read back as D writes U_DraftValue equal to the scs_Draft enum number.
                For Each sta As String In DicStatut.Keys
                    Select Case sta
                        Case "D"
                            sqlUpdate &= ", ""U_DraftValue""=" & DicStatut(sta).ToString
                        Case "F"
                            sqlUpdate &= ", ""U_FrozenValue""=" & DicStatut(sta).ToString
                        Case "A"
                            sqlUpdate &= ", ""U_ApprovedValue""=" & DicStatut(sta).ToString
                        Case "T"
                            sqlUpdate &= ", ""U_TerminatedValue""=" & DicStatut(sta).ToString
                    End Select
                Next
                SQLExec(sqlUpdate)
                ' Thrown only after the table is updated, so the stored mapping is kept even
                ' though the caller must rerun its processing.
                If trsIsActive Then Throw New Exception("Transaction interrompue. Veuillez relancer le traitement")
            End Sub

            Private Shared Function CheckEffectiveStatut(pStatus As SAPquadaTec.BoSvcContractStatus, Optional pWithTermination As Boolean = False) As String
                Dim oSvCt As SAPquadaTec.ServiceContracts
                Dim CtrId As Integer

                ' pour vérfier si un statut est utilisé : création d'un contrat
                SBOcomp.StartTransaction()
                Try
                    oSvCt = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oServiceContracts)
                    oSvCt.ServiceType = SAPquadaTec.BoServiceTypes.st_Regular
                    oSvCt.StartDate = Now
                    oSvCt.EndDate = Now
                    ' The customer is the first non-frozen customer the query returns, and both
                    ' contract dates are the current time.
                    oSvCt.CustomerCode = GetSelect("SELECT TOP 1 ""CardCode"" from OCRD where ""CardType""='C' and ""FrozenFor"" = 'N'")
                    oSvCt.ContractType = SAPquadaTec.BoContractTypes.ct_Customer
                    oSvCt.Status = pStatus
                    If pWithTermination Then
                        oSvCt.TerminationDate = Now
                    End If
                    ' Add returns 0 on success; GetNewObjectKey then gives the new ContractId,
                    ' whose Status column holds the code the database used for pStatus.
                    If oSvCt.Add = 0 Then
                        CtrId = CInt(SBOcomp.GetNewObjectKey)
                        Dim RetVal As String = GetSelect("SELECT ""Status"" from OCTR where ""ContractId"" = " & CtrId.ToString)

                        ' The rollback before returning removes the probe contract.
                        If SBOcomp.InTransaction Then SBOcomp.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack)
                        Return RetVal
                    Else
                        ' On a un pb:
                        ' Si c'est un statut terminé : il faut mettre la date de fin avant de créer le docuement
                        '                              car on peut avoir un contrat sans date fin avec le statut terminé
                        If SBOcomp.InTransaction Then SBOcomp.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack)
                        ' The first failure retries once with a termination date; a second
                        ' failure, with pWithTermination True, raises the DI error text, so the
                        ' recursion goes at most one level deep.
                        If Not pWithTermination Then
                            Return CheckEffectiveStatut(pStatus, True)
                        Else
                            Throw New Exception(SBOcomp.GetLastErrorDescription)
                        End If
                    End If
                Catch ex As Exception
                    ' Any exception, including the one thrown above, rolls back a still-open
                    ' transaction before it propagates.
                    If SBOcomp.InTransaction Then SBOcomp.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack)
                    Throw
                End Try

            End Function
        End Class

    End Class
End Class
