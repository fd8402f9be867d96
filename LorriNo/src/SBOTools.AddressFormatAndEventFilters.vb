' Turns an address, held in public string fields, into text by following a format string of "$"
' field codes, and also holds SAP Business One UI helpers for window focus, opening a
' quotation-style form and event filters. ToString() resolves the country and state against OCRY
' and OCST, reads the country's format from OADF and passes it to ToString(format).
' ToString(format) walks that format with the shared cursor iC/nC: ReadToNextField copies literal
' text, then ReadField parses one code and appends GetFieldValueByCode's value. The filter helpers
' either load a whole filter from a file or merge one event and form type into the current filter,
' and FormDataEvent is forwarded to registered form objects by UID.
Imports SAPbouiCOM
Imports ObsaTix.Objets

Partial Public Class SBOTools
#Region "Formateur d'Adresses"
    Partial Public Class clsAddressFormater
        ''' <summary>
        ''' GetFieldValueByCode decides which code picks which field, not the trailing notes: Rue is
        ''' code 1, Batiments 2, CP 3, Ville 4, BatimentsEtagePorte both 7 and B.
        ''' </summary>
        Public Rue As String = ""             'N° $7{N}$[2]
        Public Ville As String = ""           '3
        Public CP As String = ""              '4
        Public District As String = ""        '5
        Public CodeEtatFederal As String = "" '6
        ''' <summary>
        ''' ToString() replaces both state fields with the OCST row when a lookup matches, so later
        ''' code 5 output uses table values.
        ''' </summary>
        Public EtatFederal As String = ""    'Nom Etat? -> Mapping d'OCST \ Conversion OCRY!Code > OCRY!Name (Supp accents/espaces, Upper)
        Public CodePays As String = ""       'Code Pays
        Public Pays As String = ""           'Nom pays
        Public Batiments As String = ""      'Ex: DHL$8{B}$[26] ("BLDG.")
        Public BatimentsEtagePorte As String = "" 'Ex: $8{B}$N≠26 "FLOOR:" FLOOR:$8{B}$[100]" "&DD{@8B}
        Public TypeAdresse As String = ""        '9
        Public NRue As String = ""
        Public IdAdresse2 As String = ""         '10
        Public IdAdresse3 As String = ""         '11
        Public Prenom As String = ""
        Public DeuxiemePrenom As String = ""
        Public Nom As String = ""
        Public Titre As String = ""
        Public Poste As String = ""
        Public CodeLieuFonction As String = ""

        ''' <summary>
        ''' Cursor state for one formatting pass: StringFormat is the format being read, iC the
        ''' current index, nC its length, ResultString the output built so far.
        ''' </summary>
        Private StringFormat As String = ""
        Private ResultString As String = ""
        Private iC As Integer = 0
        Private nC As Integer = 0
        ''' <summary>
        ''' -1 means no truncation; an "L" code sets it and the next field consumes it.
        ''' </summary>
        Private LengthNextField As Integer = -1

        ''' <summary>
        ''' Style letters are applied in the order P, U, O, so later ones win: "PU" gives all
        ''' capitals and "UO" all lower case; other letters such as D are ignored here.
        ''' </summary>
        Private Function DoStyle(pStr As String, pStyle As String) As String
            Dim vRep = pStr
            If pStyle.Contains("P") AndAlso vRep.Length > 0 Then vRep = vRep.Substring(0, 1).ToUpper & vRep.Substring(1) 'Majuscule première lettre
            If pStyle.Contains("U") Then vRep = vRep.ToUpper 'Majuscule
            If pStyle.Contains("O") Then vRep = vRep.ToLower 'Minuscule
            Return vRep
        End Function
        ''' <summary>
        ''' Unknown codes are echoed literally, so "$$" outputs "$" and "$x" outputs "x".
        ''' </summary>
        Private Function GetFieldValueByCode(pFieldCode As String, Optional pStyle As String = "") As String
            Dim vRep As String = ""
            Select Case pFieldCode
                Case "1" 'Street
                    vRep = Rue

                Case "2" 'Block
                    vRep = Batiments 'Block

                Case "3" 'Zip Code
                    vRep = CP

                Case "4" 'City
                    vRep = Ville 'City

                Case "5" 'County
                    ' Style D forces the state name; the name is also used whenever the code is
                    ' empty.
                    If pStyle.Contains("D") OrElse CodeEtatFederal = "" Then
                        vRep = EtatFederal
                    Else
                        vRep = CodeEtatFederal
                    End If

                Case "6" 'Country
                    ' Same rule as code 5: D or an empty country code gives the country name.
                    If pStyle.Contains("D") OrElse CodePays = "" Then
                        vRep = Pays
                    Else
                        vRep = CodePays
                    End If

                Case "7" 'Building
                    vRep = BatimentsEtagePorte

                Case "B" 'ECC
                    vRep = BatimentsEtagePorte

                Case "A" 'TIPO DE DIRECCIÓN
                    vRep = TypeAdresse

                Case "T" 'N° de rue
                    vRep = NRue

                ' Inserts a line break, so one format string can produce a multi-line address.
                Case "N"
                    vRep = vbNewLine

                Case "8" 'TAX ID
                    vRep = IdAdresse2

                Case "9" 'TAX ID
                    vRep = IdAdresse3

                Case "{FN}" 'Prénom
                    vRep = Prenom

                Case "{MN}" 'Deuxième Prénom
                    vRep = DeuxiemePrenom

                Case "{LN}" 'Nom?
                    vRep = Nom

                Case "{TITLE}" 'Titre
                    vRep = Titre

                Case "{POSITION}" 'Job Role
                    vRep = Poste

                Case "{GLN}" 'ILN
                    vRep = CodeLieuFonction
                Case "L"
                    ' "L" outputs nothing and takes its length from the style text, e.g. "$L[5]$1"
                    ' with Rue "Avenue Foch" outputs "Avenu".
                    LengthNextField = xVal(pStyle)
                    Return ""
                Case Else
                    vRep = pFieldCode
            End Select

            ' Truncation runs before styling and is then reset, so only the single field right
            ' after the "L" code is cut; literal text in between is not counted.
            If LengthNextField > -1 Then
                vRep = Left(vRep, LengthNextField)
                LengthNextField = -1
            End If

            Return DoStyle(vRep, pStyle)
        End Function
        ''' <summary>
        ''' Stops with iC on the "$" (or at the end), which ReadField then skips.
        ''' </summary>
        Private Sub ReadToNextField()
            While iC < StringFormat.Length AndAlso StringFormat(iC) <> "$"
                ResultString &= StringFormat(iC)
                iC += 1
            End While
        End Sub
        ''' <summary>
        ''' Format syntax read here: "$" then a one-character code or a braced code like {FN}, then
        ''' an optional [style]. Example: "$3 $4[U]" with CP "75001" and Ville "Paris" gives
        ''' "75001 PARIS".
        ''' </summary>
        Private Sub ReadField()
            'outputs formated data
            Dim vType As String = ""
            ' Skips the "$"; if "$" is the last character, vType stays empty and an empty string
            ' is appended.
            iC += 1
            If iC < nC Then vType = StringFormat(iC)

            iC += 1
            ' Braced codes keep their braces so they match the "{FN}" style cases; an unclosed
            ' brace reads to the end and still gets a "}" appended.
            If vType = "{" Then
                While iC < nC AndAlso StringFormat(iC) <> "}"
                    vType &= StringFormat(iC)
                    iC += 1
                End While
                vType &= "}"
                iC += 1
            End If

            Dim vStyle As String = ""
            ' The style is optional; without "[" right after the code, parsing resumes at the
            ' literal text.
            If iC < nC AndAlso StringFormat(iC) = "[" Then
                'read style info
                iC += 1
                While iC < nC AndAlso StringFormat(iC) <> "]"
                    vStyle &= StringFormat(iC)
                    iC += 1
                End While
                iC += 1 'pass by the end bracket
            End If

            ResultString &= GetFieldValueByCode(vType, vStyle)
        End Sub
        ''' <summary>
        ''' Resets all cursor state, so one object can format several strings in turn; a trailing
        ''' literal with no field ends with ReadField appending an empty value.
        ''' </summary>
        Public Overloads Function [ToString](pStringFormat As String) As String
            StringFormat = pStringFormat
            ResultString = ""
            iC = 0
            nC = StringFormat.Length
            LengthNextField = -1
            While iC < nC
                ReadToNextField()
                ReadField()
            End While
            Return ResultString
        End Function
        ''' <summary>
        ''' Needs the connection behind SBOcomp; every lookup is by exact match, with no trimming
        ''' beyond what StrClean does.
        ''' </summary>
        Public Overrides Function [ToString]() As String
            Dim vRec As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

            'A partir de vCountry lookup de Country (relation entre les propriétés Nom_Pays => Format Adresse et Code_Pays => Format Adresse)
            vRec.DoQuery("SELECT ""Code"", ""Name"", ""AddrFormat"" FROM OCRY WHERE ""Code""='" & StrClean(CodePays, False) & "'")
            ' Fallback order: code from CodePays, name from Pays, then the crossed pairs, so a
            ' caller may put either a code or a name in either field.
            If vRec.EoF Then vRec.DoQuery("SELECT ""Code"", ""Name"", ""AddrFormat"" FROM OCRY WHERE ""Name""='" & StrClean(Pays, False) & "'")
            If vRec.EoF Then vRec.DoQuery("SELECT ""Code"", ""Name"", ""AddrFormat"" FROM OCRY WHERE ""Code""='" & StrClean(Pays, False) & "'")
            If vRec.EoF Then vRec.DoQuery("SELECT ""Code"", ""Name"", ""AddrFormat"" FROM OCRY WHERE ""Name""='" & StrClean(CodePays, False) & "'")
            ' Releases the COM recordset before throwing, since the normal release further down is
            ' skipped.
            If vRec.EoF Then
                If System.Runtime.InteropServices.Marshal.IsComObject(vRec) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(vRec)
                Throw New Exception("Country not found.")
            End If

            ' The address format comes from OADF through the country row's AddrFormat key.
            Dim vFormat As String = GetSelect("SELECT ""Format"" FROM OADF WHERE ""Code""=" & vRec.Fields.Item("AddrFormat").Value.ToString)

            ' Overwrites the inputs with the table's canonical code and name.
            CodePays = vRec.Fields.Item("Code").Value
            Pays = vRec.Fields.Item("Name").Value


            'A partir de CodeEtatFederal et EtatFederal on récupère le Code et le Nom de l'Etat fédéral correspondant
            vRec.DoQuery("SELECT ""Code"", ""Name"" FROM OCST WHERE ""Code""='" & StrClean(CodeEtatFederal, False) & "'")
            If vRec.EoF Then vRec.DoQuery("SELECT ""Code"", ""Name"" FROM OCST WHERE ""Name""='" & StrClean(EtatFederal, False) & "'")
            If vRec.EoF Then vRec.DoQuery("SELECT ""Code"", ""Name"" FROM OCST WHERE ""Code""='" & StrClean(EtatFederal, False) & "'")
            If vRec.EoF Then vRec.DoQuery("SELECT ""Code"", ""Name"" FROM OCST WHERE ""Name""='" & StrClean(CodeEtatFederal, False) & "'")
            ' Same four-way lookup as for countries, but with no match the caller's state values
            ' are kept instead of raising an error.
            If Not vRec.EoF Then
                CodeEtatFederal = vRec.Fields.Item("Code").Value
                EtatFederal = vRec.Fields.Item("Name").Value
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(vRec) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(vRec)
            vRec = Nothing

            Return ToString(vFormat)
        End Function

    End Class
#End Region

#Region "Others Tools"
    Partial Public Class UI
        ''' <summary>
        ''' Bound once from SBOTools.SBOapp; WithEvents is what lets the Handles clause below attach
        ''' FormDataEvent.
        ''' </summary>
        Public Shared WithEvents SBOApp As SAPbouiCOM.Application = SBOTools.SBOapp
        Public Shared Sub SetFocusToB1()
            'Changer temporairement le Title de la fenêtre pour que cela la fasse remonter
            'Ensuite le remettre car le Title est aussi le nom de la Database (et donc le Login est basé dessus)
            Dim vSBString = SBOApp.Desktop.Title

            ' The user name plus the current time makes the title unlikely to match any other
            ' running client window.
            SBOApp.Desktop.Title = "SBO under " & SBOApp.Company.UserName & " - " & Now.ToString

            Dim vProcessList() As Process = Process.GetProcessesByName("SAP Business One")

            For I As Integer = 0 To vProcessList.Length - 1
                ' The title is restored before AppActivate on a match, and after the loop when
                ' none matched, so the database name shown in it is put back on both paths.
                If vProcessList(I).MainWindowTitle = SBOApp.Desktop.Title Then
                    SBOApp.Desktop.Title = vSBString

                    AppActivate(vProcessList(I).Id)

                    Exit Sub
                End If
            Next

            SBOApp.Desktop.Title = vSBString
        End Sub

        ''' <summary>
        ''' Returns the opened form's UniqueID, or "" when the active form after the menu call is
        ''' not of type "149".
        ''' </summary>
        Public Shared Function OpenDevis(pDocEntry As Integer) As String
            OpenDevis = ""
            Dim oForm As SAPbouiCOM.Form
            Dim oRec As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            SBOApp.ActivateMenuItem("2049")
            If SboActiveForm.TypeEx = "149" Then
                oForm = SboActiveForm
                OpenDevis = oForm.UniqueID


                ' Find mode plus a value in item "8" and a click on item "1" runs the search; if
                ' OQUT has no row for pDocEntry the form stays empty in find mode.
                oForm.Mode = SAPbouiCOM.BoFormMode.fm_FIND_MODE
                oRec.DoQuery("SELECT ""DocNum"" FROM OQUT WHERE ""DocEntry""=" & pDocEntry.ToString)
                If Not oRec.EoF Then
                    DirectCast(oForm.Items.Item("8").Specific, EditText).Value = oRec.Fields.Item(0).Value.ToString
                    oForm.Items.Item("1").Click(BoCellClickType.ct_Regular)
                End If
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(oRec) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRec)
        End Function


        '--- Load Filters from file
        Public Shared Sub LoadFilters(pFileName As String, Optional ByRef pSboApp As Application = Nothing)
            ' File format: a line starting with "Events" opens a new filter, e.g. "Events
            ' et_ITEM_PRESSED 1" gives vEvt "et_ITEM_PRESSED 1" and event number 1; any later line
            ' adds the text after its first ">" (or the whole line without one) as a form type;
            ' lines before the first "Events" line are ignored.
            Dim vLine As String
            Dim vEvt As String
            Dim oEfo As EventFilter = Nothing

            Dim oSboApp As Application
            If Not pSboApp Is Nothing Then
                oSboApp = pSboApp
            Else
                oSboApp = SBOApp
            End If

            Dim oEventFilters As New EventFiltersClass

            Dim oReader As System.IO.StreamReader = New System.IO.StreamReader(pFileName)
            Try
            While Not oReader.EndOfStream
                vLine = oReader.ReadLine
                If vLine.StartsWith("Events") Then
                    vEvt = vLine.Substring(vLine.IndexOf(" ") + 1)
                    oEfo = oEventFilters.Add(CInt(vEvt.Substring(vEvt.IndexOf(" "))))
                ElseIf Not oEfo Is Nothing Then
                    oEfo.AddEx(vLine.Substring(vLine.IndexOf(">") + 1))
                End If
            End While
            ' Replaces the application's whole filter set; the Finally closes the file even when
            ' CInt throws on a malformed line.
            oSboApp.SetFilter(oEventFilters)
            Finally
            oReader.Close()
            End Try
        End Sub

        'Adds the event filter (and the form type) if the SBO Application does not have it yet.
        Public Shared Sub CheckEventFilter(pEventType As SAPbouiCOM.BoEventTypes, Optional pFormType As String = Nothing)
            ' Does nothing when no application object is bound.
            If Not SBOApp Is Nothing Then
                Dim vEvfs As SAPbouiCOM.EventFilters = SBOApp.GetFilter()
                Dim vEvf As SAPbouiCOM.EventFilter

                'SI LE FILTRE ACTUEL EST VIDE: 
                '	GetFilter renvoie via BoEventTypes.et_ALL_EVENTS le et_FORM_VIS_RESIZE présent par défaut pour que B1 rafraichisse correctement l'affichage du Form.
                '   Pour contourner ca on vérifie que ce nombre.
                If vEvfs Is Nothing OrElse vEvfs.Count = 0 OrElse (vEvfs.Count = 1 AndAlso vEvfs.Item(0).EventType = SAPbouiCOM.BoEventTypes.et_ALL_EVENTS AndAlso vEvfs.Item(0).Count = 1 AndAlso vEvfs.Item(0).Item(0).StringValue = "ALL_FORMS") Then
                    vEvfs = New EventFilters 'Réinitialiser le eventfilter pour remove the et_FORM_VISIBLE event that Bo adds automatically
                End If

                vEvf = Nothing
                ' Reuses the entry for this event type when there is one, so repeat calls never
                ' add the same event twice.
                For I As Integer = 0 To vEvfs.Count - 1
                    If vEvfs.Item(I).EventType = pEventType Then
                        vEvf = vEvfs.Item(I)
                        Exit For
                    End If
                Next

                If vEvf Is Nothing Then vEvf = vEvfs.Add(pEventType)

                ' A form type that is already present exits before SetFilter, leaving the filter
                ' untouched; with no form type only the event entry is ensured.
                If Not pFormType Is Nothing Then
                    For I As Integer = 0 To vEvf.Count - 1
                        If vEvf.Item(I).StringValue = pFormType Then
                            Exit Sub
                        End If
                    Next
                    vEvf.AddEx(pFormType)
                End If

                SBOApp.SetFilter(vEvfs)
            End If
        End Sub

        ''' <summary>
        ''' Forms not registered in htForms under their UID are ignored; BubbleEvent is passed on by
        ''' reference so the form object's value reaches the caller.
        ''' </summary>
        Private Shared Sub SBOapp_FormDataEvent(ByRef BusinessObjectInfo As SAPbouiCOM.BusinessObjectInfo, ByRef BubbleEvent As Boolean) Handles SBOApp.FormDataEvent
            Try
                Dim vFormUID As String = BusinessObjectInfo.FormUID
                Try
                    Dim vHt As Hashtable = SBOTools.UI.Forms.htForms
                    If vHt.ContainsKey(vFormUID) Then
                        DirectCast(vHt.Item(vFormUID), clsSBOForms).FormDataEvent(BusinessObjectInfo, BubbleEvent)
                    End If
                    vHt = Nothing
                Catch ex As Exception
                    ' Handler failures go to the status bar with form type, UID and event; the
                    ' outer Catch shows a message box only when this reporting step itself fails.
                    SetStatusBarMessage(My.Application.Info.ProductName & " : SBOapp_FormDataEvent : " & ex.Message & " (Détails: FormType=" & BusinessObjectInfo.FormTypeEx.ToString & ",FormUID=" & vFormUID.ToString & ",Evt=" & BusinessObjectInfo.EventType.ToString & " " & ex.StackTrace & ")", SAPbouiCOM.BoMessageTime.bmt_Medium, True)
                End Try
            Catch ex As Exception
                MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Exception SBOTOOLS")
            End Try
        End Sub
    End Class
#End Region
End Class
