Partial Public Class LicenseLib

    ''' <summary>
    ''' Charge la licence enregistrée par SaveInDb (table @IXVINOR_LIC, ligne du logiciel AppName).
    ''' Sans société, sans table ou sans ligne : statut Empty.
    ''' </summary>
    Friend Shared Sub LoadFromDB()
        _InstallNr = "" : _NbUsers = 0 : _ExpirationDate = Nothing : _Options = "" : _Signature = ""
        _Statut = enLicenseStatut.Empty
        If SBOtools.SBOComp Is Nothing OrElse Not SBOtools.UDTExists("IXVINOR_Lic") Then Exit Sub

        Dim RS As SAPquadaTec.Recordset = SBOtools.SBOComp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        RS.DoQuery("SELECT ""Name"", ""U_InstallNr"", ""U_NbUsers"", ""U_Expire"", ""U_Options"", ""U_Signature"" FROM ""@IXVINOR_LIC""")
        Do Until RS.EoF
            ' Même correspondance que le DELETE de SaveInDb : '-' et '_' sont équivalents
            If ObsaTix.Objets.GetStr(RS.Fields.Item("Name").Value, False).Replace("-", "_") = _AppName.Replace("-", "_") Then
                AppName = ObsaTix.Objets.GetStr(RS.Fields.Item("Name").Value, False)
                _InstallNr = ObsaTix.Objets.GetStr(RS.Fields.Item("U_InstallNr").Value, False)
                _NbUsers = CInt(ObsaTix.Objets.GetVal(RS.Fields.Item("U_NbUsers").Value, 0))
                Dim Expire As Object = RS.Fields.Item("U_Expire").Value
                If TypeOf Expire Is Date Then
                    _ExpirationDate = Expire
                Else
                    ' SaveInDb écrit la date au format yyyyMMdd
                    _ExpirationDate = Date.ParseExact(Left(ObsaTix.Objets.GetStr(Expire, True), 8), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
                End If
                _Options = ObsaTix.Objets.GetStr(RS.Fields.Item("U_Options").Value, False)
                _Signature = ObsaTix.Objets.GetStr(RS.Fields.Item("U_Signature").Value, False)
                If _Signature <> "" Then _Statut = enLicenseStatut.ForValidate
                Exit Do
            End If
            RS.MoveNext()
        Loop
    End Sub

End Class
