' Installs and queries the DEEE and SORECOP eco-contribution settings.
' CheckInstall_DEEESORECOP_OR_ECOTAXEV2 picks a management mode, optionally by asking the user,
' and then runs either the ecotaxe install or both the DEEE and SORECOP installs. Each of those
' installs loads a .o1umd definition, adds its code as a valid value of the OEXD field OPT1_TAX,
' and fills its user table from a tab-separated CSV when the table is empty. GetFretCode uses the
' same OPT1_TAX value to find the matching expense code. The price functions read an item's row in
' the table and compute a unit price, and the amount functions multiply that price by a quantity.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports ObsaTix

Partial Public Class SBOTools

    Partial Public Class ParamsStdO1

        ''' <summary>
        ''' Member names double as data: GetFretCode embeds pType.ToString, for example "DEEE", in
        ''' its SQL filter, so renaming a member changes which expense row is found.
        ''' </summary>
        Public Enum en_ParamStdO1Type
            DEEE
            SORECOP
        End Enum

        ''' <summary>
        ''' Vérifie si lors de l'installation d'Opti-One la DEEE et/ou la SOREPOP est installée, et sinon les installent. Déclenche aussi EcotaxeV2.
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CheckInstall_DEEESORECOP_OR_ECOTAXEV2(ByVal pPromptforSelection As Boolean, ByVal pmodeInstal As clsEcotaxe.en_EcotaxeManagement, Optional ByVal pForceInstall As Boolean = False) As Boolean
            ' Without prompting, the caller's mode is used as given.
            Dim modeInstal As clsEcotaxe.en_EcotaxeManagement = pmodeInstal

            If pPromptforSelection Then
                ' The mode already set for the company is read first; a company already on
                ' Ecotaxe_UDO is never asked again.
                modeInstal = clsEcotaxe.GetEcotaxeManagementInCompany(SBOcomp)

                Select Case modeInstal
                    Case clsEcotaxe.en_EcotaxeManagement.Ecotaxe_UDO
                    Case Else
                        Try
                            ' If the prompt throws, the error is swallowed and modeInstal keeps
                            ' the value read from the company just above.
                            modeInstal = clsEcotaxe.PromptEcotaxeManagement(SBOcomp.CompanyDB)
                        Catch ex2 As Exception

                        End Try
                End Select
            End If

            ' VB's Or does not short-circuit, so every install call below runs even when an
            ' earlier one already reported a change.
            Dim bChanged As Boolean = False

            Select Case modeInstal
                Case clsEcotaxe.en_EcotaxeManagement.Ecotaxe_UDO
                    ' Any mode other than the two handled here installs nothing, so the function
                    ' returns False.
                    bChanged = bChanged Or clsEcotaxe.CheckInstall(pForceInstall, False)

                Case clsEcotaxe.en_EcotaxeManagement.DEEE_SORECOP_UDT
                    bChanged = bChanged Or ParamsStdO1.CheckInstallDEEE()
                    ' Both taxes are installed together in DEEE_SORECOP_UDT mode.
                    bChanged = bChanged Or ParamsStdO1.CheckInstallSORECOP()

            End Select

            Return bChanged
        End Function

        ''' <summary>
        ''' Vérifie si lors de l'installation d'Opti-One la DEEE est installée, et sinon le paramétrage standard de la DEEE.
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CheckInstallDEEE() As Boolean
            Dim bChanged As Boolean = False

            Try
                ' The user-field metadata must be created before the table is read or filled
                ' below; a change here sets bChanged.
                bChanged = CheckInstall(My.Application.Info.DirectoryPath & "\ParamsStdO1_DEEE.o1umd", True, False, False, False, Nothing, Nothing)
                ' Adding "DEEE" as a valid value of OEXD.OPT1_TAX is what lets GetFretCode(DEEE)
                ' find an expense code later.
                bChanged = bChanged Or DI.UserFields.AddValidValue("OEXD", "OPT1_TAX", "DEEE", "DEEE")


                ' Seeding happens only when the table has no rows, so rows already there,
                ' including edited ones, are never overwritten.
                Dim maxC As Integer = GetSelect("SELECT COUNT(""Code"") FROM ""@OPT1_DEEE""")

                If maxC = 0 Then
                    ' vide
                    Dim odt As SAPquadaTec.UserTable = SBOcomp.UserTables.Item("OPT1_DEEE")
                    Dim allCSV As String = Objets.FileRead(My.Application.Info.DirectoryPath & "\ParamsStdO1_DEEE.csv", False, True, Nothing, True)

                    Dim sr As New IO.StringReader(allCSV)
                    ' The first CSV line is read and discarded as the column header.
                    Dim T As String = sr.ReadLine()

                    T = sr.ReadLine()

                    Dim Values() As String = T.Split(Chr(9))
                    ' A blank line ends the import, so any rows after it are ignored.
                    Do Until T = ""


                        ' Columns map by position: for a line "A<TAB>B<TAB>..." Values(0) "A"
                        ' becomes the Code and Values(1) "B" the Name, and Values(2) to Values(8)
                        ' fill the user fields in order.
                        odt.Code = Values(0)
                        odt.Name = Values(1)
                        odt.UserFields.Fields.Item("U_Description").Value = Values(2)
                        odt.UserFields.Fields.Item("U_PallierBas").Value = Values(3)
                        odt.UserFields.Fields.Item("U_PallierHaut").Value = Values(4)
                        odt.UserFields.Fields.Item("U_TypePrix").Value = Values(5)
                        odt.UserFields.Fields.Item("U_MontantS").Value = Values(6)
                        odt.UserFields.Fields.Item("U_Categorie").Value = Values(7)
                        odt.UserFields.Fields.Item("U_Flux").Value = Values(8)

                        ' A failing row stops the import, and its raw line is put in the message.
                        ' Rows added before it stay in the table.
                        If odt.Add <> 0 Then
                            If System.Runtime.InteropServices.Marshal.IsComObject(odt) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(odt)
                            Throw New Exception("Erreur lors de l'ajout de la ligne suivante dans la table 'OPT1_DEEE' : '" & T & "'" & vbCrLf & _
                                                "Avec le message suivant : " & SBOcomp.GetLastErrorDescription)
                        End If

                        ' ReadLine returns Nothing at the end of the text, which exits the loop
                        ' without splitting.
                        T = sr.ReadLine
                        If T Is Nothing Then
                            Exit Do
                        Else
                            Values = T.Split(Chr(9))
                        End If
                    Loop

                    If System.Runtime.InteropServices.Marshal.IsComObject(odt) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(odt)


                    ' A seeded table counts as a change even when CheckInstall reported none.
                    bChanged = True
                End If

            Catch Ex As Exception
                ' Every failure is wrapped with a DEEE-specific message, and the original is kept
                ' as InnerException.
                Throw New Exception("Erreur lors de l'installation du paramétrage standard Opti-One de la DEEE via le message suivant : " & Ex.Message, Ex)
            End Try

            Return bChanged
        End Function




        Public Shared Function GetFretCode(ByVal pType As en_ParamStdO1Type) As Integer
            ' Returns the first expense code tagged with the enum name, for example U_OPT1_TAX =
            ' 'SORECOP'.
            Return GetSelect("SELECT TOP 1 ""ExpnsCode"" FROM ""OEXD"" WHERE ""U_OPT1_TAX"" = '" & pType.ToString & "'")
        End Function

        Public Shared Function GetDEEEPriceForItm(ByVal pItemCode As String) As Double
            ' For a 'Fixe' type the stored amount is the unit price; otherwise it is a rate per
            ' weight, for example 0.5 × BWeight1 4 = 2.0. The LEFT JOIN keeps items that have no
            ' DEEE code, and the appended SELECT 0 returns a row even when the item code matches
            ' nothing.
            Dim S As String = "SELECT CASE WHEN ""deee"".""U_TypePrix"" = 'Fixe' THEN CAST(COALESCE(""deee"".""U_MontantS"", 0) AS DECIMAL(19, 6)) ELSE ""deee"".""U_MontantS"" * ""art"".""BWeight1"" END " & _
                    " FROM ""OITM"" ""art""" & _
                    " LEFT JOIN ""@OPT1_DEEE"" ""deee"" ON ""deee"".""Code"" = ""art"".""U_OPT1_DEEE""" & _
                    " WHERE ""art"".""ItemCode"" = '" & Objets.StrClean(pItemCode, False) & "'" & _
                    " UNION ALL SELECT 0"
            ' On HANA a SELECT without a table must read FROM DUMMY, so the trailing union branch
            ' gets it here.
            If IsB1HVersion Then S = S & " FROM DUMMY"
            ' The query text is converted to a Double by Objets.xVal.
            Return Objets.xVal(GetSelect(S))
        End Function
        Public Shared Function GetDEEEAmountForItm(ByVal pItemCode As String, ByVal pQuantity As Double) As Double
            ' Math.Round uses banker's rounding by default: price 2.0 × quantity 3 gives 6.0,
            ' while a midpoint result of 0.125 becomes 0.12.
            Return Math.Round(GetDEEEPriceForItm(pItemCode) * pQuantity, 2)
        End Function


        ''' <summary>
        ''' Vérifie si lors de l'installation d'Opti-One la SORECOP est installée, et sinon le paramétrage standard de la SORECOP.
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CheckInstallSORECOP() As Boolean
            ' Same flow as CheckInstallDEEE, applied to the SORECOP definition, CSV file and
            ' table.
            Dim bChanged As Boolean = False

            Try
                bChanged = CheckInstall(My.Application.Info.DirectoryPath & "\ParamsStdO1_SORECOP.o1umd", True, False, False, False, Nothing, Nothing)
                bChanged = bChanged Or DI.UserFields.AddValidValue("OEXD", "OPT1_TAX", "SORECOP", "SORECOP")


                ' As with DEEE, only an empty table is seeded from the CSV.
                Dim maxC As Integer = GetSelect("SELECT COUNT(""Code"") FROM ""@OPT1_SORECOP""")

                If maxC = 0 Then
                    ' vide
                    Dim odt As SAPquadaTec.UserTable = SBOcomp.UserTables.Item("OPT1_SORECOP")
                    Dim allCSV As String = Objets.FileRead(My.Application.Info.DirectoryPath & "\ParamsStdO1_SORECOP.csv", False, True, Nothing, True)

                    Dim sr As New IO.StringReader(allCSV)
                    Dim T As String = sr.ReadLine()

                    T = sr.ReadLine()

                    Dim Values() As String = T.Split(Chr(9))
                    Do Until T = ""


                        ' The SORECOP CSV has seven columns, Values(0) to Values(6), with no
                        ' Categorie or Flux field.
                        odt.Code = Values(0)
                        odt.Name = Values(1)
                        odt.UserFields.Fields.Item("U_Description").Value = Values(2)
                        odt.UserFields.Fields.Item("U_PallierBas").Value = Values(3)
                        odt.UserFields.Fields.Item("U_PallierHaut").Value = Values(4)
                        odt.UserFields.Fields.Item("U_TypePrix").Value = Values(5)
                        odt.UserFields.Fields.Item("U_MontantS").Value = Values(6)

                        ' A failed row releases the table object and stops the import; earlier
                        ' rows stay added.
                        If odt.Add <> 0 Then
                            If System.Runtime.InteropServices.Marshal.IsComObject(odt) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(odt)
                            Throw New Exception("Erreur lors de l'ajout de la ligne suivante dans la table 'OPT1_SORECOP' : '" & T & "'" & vbCrLf & _
                                                "Avec le message suivant : " & SBOcomp.GetLastErrorDescription)
                        End If

                        T = sr.ReadLine
                        If T Is Nothing Then
                            Exit Do
                        Else
                            Values = T.Split(Chr(9))
                        End If
                    Loop

                    If System.Runtime.InteropServices.Marshal.IsComObject(odt) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(odt)


                    ' Seeding the table always reports a change.
                    bChanged = True
                End If

            Catch Ex As Exception
                Throw New Exception("Erreur lors de l'installation du paramétrage standard Opti-One de la SORECOP via le message suivant : " & Ex.Message, Ex)
            End Try

            Return bChanged
        End Function


        Public Shared Function GetSORECOPPriceForItm(ByVal pItemCode As String) As Double
            ' For a non-fixed type the amount is scaled by the item's storage capacity field, for
            ' example 0.1 × 32 = 3.2. The appended 0 row covers unknown items.
            Dim S As String = "SELECT CASE WHEN ""sorecop"".""U_TypePrix"" = 'Fixe' THEN CAST(COALESCE(""sorecop"".""U_MontantS"", 0) AS DECIMAL(19, 6)) ELSE ""sorecop"".""U_MontantS"" * ""art"".""U_OPT1_CAP_STOCKAGE"" END " & _
                    " FROM ""OITM"" ""art""" & _
                    " LEFT JOIN ""@OPT1_SORECOP"" ""sorecop"" ON ""sorecop"".""Code"" = ""art"".""U_OPT1_SORECOP""" & _
                    " WHERE ""art"".""ItemCode"" = '" & Objets.StrClean(pItemCode, False) & "'" & _
                    " UNION ALL SELECT 0"

            ' The HANA-only DUMMY suffix, as in GetDEEEPriceForItm.
            If IsB1HVersion Then S = S & " FROM DUMMY"

            Return Objets.xVal(GetSelect(S))
        End Function
        Public Shared Function GetSORECOPAmountForItm(ByVal pItemCode As String, ByVal pQuantity As Double) As Double
            ' Same rounding as GetDEEEAmountForItm: two decimals, midpoints to even.
            Return Math.Round(GetSORECOPPriceForItm(pItemCode) * pQuantity, 2)
        End Function


    End Class
End Class
