' Compares the user table, field and key definitions held in the DataSet ds with what the company
' database already has, then creates the missing ones through the DI metadata objects.
' SearchWhatToDo fills ColTablesToCreate, ColFieldsToCreate and ColIndexsToCreate.
' GetUserConfirmation shows their contents in a dialog. DoWhatToDo walks the same three
' collections to create tables, then fields, then keys. WaitForB1Notif then blocks until the UI
' application has taken the changes in. DoCheckInstall chains these steps in that order, and ds
' must be loaded by LoadDefs before SearchWhatToDo runs.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class SBOTools
    Partial Public Class DI
        Partial Public Class UserMetaDataDefinitionsManager

            ''' <summary>
            ''' Fills the three pending-work collections and returns True when at least one of them
            ''' is non-empty. Tables come from OUTB rows missing from the database's OUTB. Fields
            ''' come from CUFD rows whose table is being created or whose U_ column is absent. Keys
            ''' come from OUKD rows missing from the database's OUKD.
            ''' </summary>
            Public Function SearchWhatToDo() As Boolean
                ' Precondition: without loaded definitions there is nothing to compare, so the
                ' call fails loudly instead of returning False.
                If ds Is Nothing Then
                    Throw New Exception("UserMetaDataDefinitionsManager.SearchWhatToDo can't be called before UserMetaDataDefinitionsManager.LoadDefs !")
                End If

                Dim dt As System.Data.DataTable
                Dim tmpFldName, tmpIdxName As String
                Dim i As Integer
                Dim OneTableToCheck As String = ""
                Dim tmpTable As String
                ' One recordset is reused for every per-table column probe below and released once
                ' all three passes are done.
                Dim rs As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                Dim TableDefAsString As String = ""

                dt = ds.Tables("OUTB")
                For i = 0 To dt.Rows.Count - 1
                    tmpTable = dt.Rows(i).Item("TableName")
                    ' An empty lookup result means the database has no OUTB row with the
                    ' upper-cased name. The name is added as both item and key, so later Contains
                    ' checks can find it by name.
                    If SBOTools.GetSelect("SELECT 1 FROM OUTB WHERE ""TableName""='" & ObsaTix.Objets.StrClean(tmpTable.ToUpper, False) & "'") = "" Then
                        ColTablesToCreate.Add(tmpTable, tmpTable)
                    End If
                Next

                dt = ds.Tables("CUFD")
                dt.DefaultView.Sort = "TableID, AliasID"
                For i = 0 To dt.Rows.Count - 1
                    tmpTable = dt.Rows(i).Item("TableID")
                    tmpFldName = dt.Rows(i).Item("AliasID")
                    ' TableID carries an '@' prefix that OUTB names lack: "@MYTAB" becomes "MYTAB"
                    ' before the lookup. Every field of a table that is about to be created is
                    ' queued without probing, since the table does not exist yet.
                    If ColTablesToCreate.Contains(tmpTable.Replace("@", "")) Then
                        ColFieldsToCreate.Add(tmpTable & "." & tmpFldName)
                    Else
                        ' The column list is re-read only when TableID changes from the previous
                        ' row's, so consecutive rows for the same table share one probe and one
                        ' TableDefAsString.
                        If tmpTable <> OneTableToCheck Then
                            ' The WHERE 1=2 condition returns no rows, but the recordset still
                            ' carries the table's columns. Double quotes inside the name are
                            ' doubled so the quoted identifier stays intact.
                            rs.DoQuery("SELECT * FROM """ & tmpTable.ToUpper().Replace("""", """""") & """ WHERE 1=2")
                            Try
                                ' Turning "/>" into ">" makes self-closing column elements read
                                ' like opening tags, so "<U_REF/>" becomes "<U_REF>" and the later
                                ' Contains test matches either form.
                                TableDefAsString = rs.GetAsXML().Replace("/>", ">")
                            Catch ex As Exception
                                ' If the XML export fails, an equivalent string is built directly
                                ' from the field names, one "<Name>" per column, so the test at
                                ' the field check behaves the same.
                                TableDefAsString = ""
                                For idx As Integer = 0 To rs.Fields.Count - 1
                                    TableDefAsString &= "<" & rs.Fields.Item(idx).Name & ">"
                                Next
                            End Try
                            OneTableToCheck = tmpTable
                        End If

                        ' User columns carry a U_ prefix, so AliasID "REF" is looked up as
                        ' "<U_REF>". The closing '>' keeps "<U_REF>" from matching a column such
                        ' as "<U_REF2>".
                        If Not TableDefAsString.Contains("<U_" & tmpFldName & ">") Then
                            ColFieldsToCreate.Add(tmpTable & "." & tmpFldName)
                        End If
                    End If
                Next

                dt = ds.Tables("OUKD")
                For i = 0 To dt.Rows.Count - 1
                    tmpTable = dt.Rows(i).Item("TableName")
                    tmpIdxName = dt.Rows(i).Item("KeyName")
                    ' A key is queued only when no OUKD row matches both the upper-cased table
                    ' name and the key name.
                    Dim tb As String = SBOTools.GetSelect("SELECT 1 FROM OUKD WHERE ""TableName""='" &
                                                       ObsaTix.Objets.StrClean(tmpTable.ToUpper, False) &
                                                       "' AND ""KeyName""='" & ObsaTix.Objets.StrClean(tmpIdxName, False) & "'")
                    If tb = "" Then ColIndexsToCreate.Add(tmpTable & "." & tmpIdxName)
                Next

                If Marshal.IsComObject(rs) Then Marshal.ReleaseComObject(rs)

                ' False is returned only when all three collections are empty, which
                ' DoCheckInstall reads as nothing to create.
                If ColTablesToCreate.Count <= 0 AndAlso
                    ColFieldsToCreate.Count <= 0 AndAlso
                    ColIndexsToCreate.Count <= 0 Then Return False

                Return True
            End Function

            ''' <summary>
            ''' Lists the pending items in the confirmation dialog and returns True only when its
            ''' Result is Ok. Keys and fields of a table being created are not listed, because the
            ''' table line stands for them; DoWhatToDo still creates them.
            ''' </summary>
            Public Function GetUserConfirmation(Optional ByVal pExitAddOnIfNot As Boolean = False) As Boolean
                Dim __frmConfirmeMetaData As frmConfirmeMetaData = New frmConfirmeMetaData
                Dim LI As ListViewItem

                For Each ss As String In ColTablesToCreate
                    LI = __frmConfirmeMetaData.lvElts.Items.Add("Table")
                    LI.SubItems.Add(ss)
                Next

                For Each ss As String In ColIndexsToCreate
                    ' The part before the first '.' with '@' removed is the table name, so
                    ' "@MYTAB.IDX1" is checked as "MYTAB". Every entry built by SearchWhatToDo
                    ' contains a '.', so IndexOf never returns -1 here.
                    If ColTablesToCreate.Contains(ss.Substring(0, ss.IndexOf(".")).Replace("@", "")) = False Then
                        LI = __frmConfirmeMetaData.lvElts.Items.Add("Index")
                        LI.SubItems.Add(ss)
                    End If
                Next

                For Each ss As String In ColFieldsToCreate
                    If ColTablesToCreate.Contains(ss.Substring(0, ss.IndexOf(".")).Replace("@", "")) = False Then
                        LI = __frmConfirmeMetaData.lvElts.Items.Add("Champs")
                        LI.SubItems.Add(ss)
                    End If
                Next

                __frmConfirmeMetaData.ShowDialog()
                ' With pExitAddOnIfNot set, any result other than Ok shows a notice and asks the
                ' application to exit. The method still returns False to its caller afterwards.
                If pExitAddOnIfNot AndAlso __frmConfirmeMetaData.Result <> MsgBoxResult.Ok Then
                    MsgBox("Impossible de continuer si la structure de la base n'est pas modifiée." & vbCrLf &
                           "L'add-on va se terminer.", MsgBoxStyle.Information)
                    System.Windows.Forms.Application.Exit()
                End If
                Return __frmConfirmeMetaData.Result = MsgBoxResult.Ok
            End Function

            ''' <summary>
            ''' Creates every queued table, then field, then key; tables come first because fields
            ''' and keys are attached to them. The first failed Add throws with the DI error text,
            ''' and items created before it stay in place. One step counter runs across all three
            ''' loops to drive the B1 and WinForms progress bars together.
            ''' </summary>
            Public Sub DoWhatToDo(Optional ByVal pUseB1ProgressBar As Boolean = True,
                                  Optional ByVal pUseB1StatusBar As Boolean = True,
                                  Optional ByVal pWinFormProgressBar As System.Windows.Forms.ProgressBar = Nothing,
                                  Optional ByVal pWinFormLabel As System.Windows.Forms.Label = Nothing)
                Dim _AutoRefresh As Boolean = False
                Dim dr As System.Data.DataRow
                Dim tmpDRs() As System.Data.DataRow
                Dim dtTable, dtChildTable As System.Data.DataTable
                Dim tmpFldName, tmpIdxName As String
                Dim tmpTable As String

                ' B1 progress and status output are used only when SBOapp is attached, whatever
                ' the parameters say.
                Dim useB1PB As Boolean = If(SBOapp Is Nothing, False, pUseB1ProgressBar)

                Dim useB1SB As Boolean = If(SBOapp Is Nothing, False, pUseB1StatusBar)

                Dim ProgBar As SAPbouiCOM.ProgressBar = Nothing
                ' One step per queued item. For example, 1 table, 5 fields and 2 keys give a
                ' maximum of 8 for both bars.
                Dim ProgTotalRecCount As Integer = ColTablesToCreate.Count + ColFieldsToCreate.Count + ColIndexsToCreate.Count
                Dim ProgCurrentRecNb As Integer = 0

                If SBOapp IsNot Nothing Then
                    ' Automatic metadata refresh is switched off for the batch. It is turned back
                    ' on at the end only if it was on before.
                    _AutoRefresh = SBOapp.MetadataAutoRefresh
                    If _AutoRefresh Then SBOapp.MetadataAutoRefresh = False
                    If useB1PB Then ProgBar = SBOapp.StatusBar.CreateProgressBar("Mise à jour de la structure de la base de données...", ProgTotalRecCount, False)
                End If
                If pWinFormProgressBar IsNot Nothing Then pWinFormProgressBar.Maximum = ProgTotalRecCount

                dtTable = ds.Tables("OUTB")
                For Each MainTableToCreate As String In ColTablesToCreate

                    Dim ProgBarText As String = "Création de la table utilisateur " & MainTableToCreate
                    If useB1SB Then SBOapp.StatusBar.SetText(ProgBarText, SAPbouiCOM.BoMessageTime.bmt_Medium, SAPbouiCOM.BoStatusBarMessageType.smt_Success)
                    If pWinFormLabel IsNot Nothing Then pWinFormLabel.Text = ProgBarText

                    ' Queued names come from this same OUTB table, so the Select finds at least
                    ' one row and index 0 is its first match.
                    dr = dtTable.Select("TableName='" & ObsaTix.Objets.StrClean(MainTableToCreate, False) & "'")(0)

                    Dim UserTable As SAPquadaTec.UserTablesMD
                    UserTable = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserTables)
                    UserTable.TableName = dr.Item("TableName")
                    UserTable.TableDescription = dr.Item("Descr")
                    UserTable.TableType = dr.Item("ObjectType")
                    ' Only "Y" makes the table archivable; any other value, including empty, gives
                    ' tNO.
                    UserTable.Archivable = IIf(dr.Item("Archivable") = "Y", SAPquadaTec.BoYesNoEnum.tYES, SAPquadaTec.BoYesNoEnum.tNO)

                    Dim iRet As Integer = -99
                    iRet = UserTable.Add
                    If iRet <> 0 Then Throw New Exception("Impossible de créer la table " & MainTableToCreate & " : " & SBOcomp.GetLastErrorDescription())
                    If Marshal.IsComObject(UserTable) Then Marshal.ReleaseComObject(UserTable)

                    ProgCurrentRecNb += 1
                    If useB1PB Then ProgBar.Value = ProgCurrentRecNb
                    If pWinFormProgressBar IsNot Nothing Then pWinFormProgressBar.Value = ProgCurrentRecNb
                Next

                dtTable = ds.Tables("CUFD")
                dtChildTable = ds.Tables("UFD1")
                dtChildTable.DefaultView.Sort = "TableID, FieldID, IndexID"
                For Each FieldToCreate As String In ColFieldsToCreate

                    Dim ProgBarText As String = "Création du champ utilisateur " & FieldToCreate
                    If useB1SB Then SBOTools.StatusBarSetText(ProgBarText, SAPbouiCOM.BoMessageTime.bmt_Medium, SAPbouiCOM.BoStatusBarMessageType.smt_Success)
                    If pWinFormLabel IsNot Nothing Then pWinFormLabel.Text = ProgBarText

                    tmpTable = FieldToCreate.Substring(0, FieldToCreate.IndexOf("."))
                    tmpFldName = FieldToCreate.Substring(FieldToCreate.IndexOf(".") + 1)
                    ' The queued entry is split at its first '.': "@MYTAB.REF" gives "@MYTAB" and
                    ' "REF", which locate the CUFD row.
                    dr = dtTable.Select("TableID='" & tmpTable & "' AND AliasID='" & tmpFldName & "'")(0)

                    Dim UserField As SAPquadaTec.UserFieldsMD
                    UserField = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                    UserField.TableName = dr.Item("TableID")
                    UserField.Name = dr.Item("AliasID")
                    UserField.Description = dr.Item("Descr")
                    ' A TypeID outside these five codes leaves Type at whatever the new object
                    ' starts with.
                    Select Case dr.Item("TypeID")
                        Case "A" : UserField.Type = SAPquadaTec.BoFieldTypes.db_Alpha
                        Case "D" : UserField.Type = SAPquadaTec.BoFieldTypes.db_Date
                        Case "B" : UserField.Type = SAPquadaTec.BoFieldTypes.db_Float
                        Case "M" : UserField.Type = SAPquadaTec.BoFieldTypes.db_Memo
                        Case "N" : UserField.Type = SAPquadaTec.BoFieldTypes.db_Numeric
                    End Select
                    Dim tmpStr As String = ObsaTix.Objets.GetStr(dr.Item("EditType"), False)
                    ' EditType maps one character to a subtype. An empty value gives st_None, and
                    ' an unknown code leaves SubType unset.
                    Select Case tmpStr
                        Case "" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_None
                        Case "?" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Address
                        Case "Q" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Quantity
                        Case "%" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Percentage
                        Case "I" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Image
                        Case "B" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Link
                        Case "M" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Measurement
                        Case "#" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Phone
                        Case "P" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Price
                        Case "T" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Time
                        Case "R" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Rate
                        Case "S" : UserField.SubType = SAPquadaTec.BoFldSubTypes.st_Sum
                    End Select
                    UserField.Size = ObsaTix.Objets.GetVal(dr.Item("SizeID"), 0)

                    UserField.EditSize = ObsaTix.Objets.GetVal(dr.Item("EditSize"), 0)
                    If ObsaTix.Objets.GetStr(dr.Item("Dflt"), False) <> "" Then UserField.DefaultValue = ObsaTix.Objets.GetStr(dr.Item("Dflt"), False)
                    ' Any NotNull value other than "N", including an empty one, makes the field
                    ' mandatory.
                    If ObsaTix.Objets.GetStr(dr.Item("NotNull"), False) <> "N" Then UserField.Mandatory = SAPquadaTec.BoYesNoEnum.tYES
                    If ObsaTix.Objets.GetStr(dr.Item("RTable"), False) <> "" Then UserField.LinkedTable = ObsaTix.Objets.GetStr(dr.Item("RTable"), False)

                    ' UFD1 rows with the same TableID and FieldID supply the valid values. Each
                    ' row fills the current entry, and Add is called only between rows, so 3 rows
                    ' make 2 Add calls.
                    tmpDRs = dtChildTable.Select("TableID='" & dr.Item("TableID") & "' AND FieldID=" & ObsaTix.Objets.GetVal(dr.Item("FieldID"), 0).ToString)
                    For idx As Integer = 0 To tmpDRs.Length - 1
                        UserField.ValidValues.Value = tmpDRs(idx).Item("FldValue")
                        UserField.ValidValues.Description = tmpDRs(idx).Item("Descr")
                        If idx < tmpDRs.Length - 1 Then UserField.ValidValues.Add()
                    Next

                    Dim iRet As Integer = -99
                    iRet = UserField.Add
                    If iRet <> 0 Then Throw New Exception("Impossible de créer le champ " & FieldToCreate & " : " & SBOcomp.GetLastErrorDescription())
                    If Marshal.IsComObject(UserField) Then Marshal.ReleaseComObject(UserField)

                    ProgCurrentRecNb += 1
                    If useB1PB Then ProgBar.Value = ProgCurrentRecNb
                    If pWinFormProgressBar IsNot Nothing Then pWinFormProgressBar.Value = ProgCurrentRecNb
                Next

                dtTable = ds.Tables("OUKD")
                dtChildTable = ds.Tables("UKD1")
                dtChildTable.DefaultView.Sort = "TableName, KeyID, SubKeyID"
                For Each IndexToCreate As String In ColIndexsToCreate

                    Dim ProgBarText As String = "Création de l'index utilisateur " & IndexToCreate
                    If useB1SB Then SBOTools.StatusBarSetText(ProgBarText, SAPbouiCOM.BoMessageTime.bmt_Medium, SAPbouiCOM.BoStatusBarMessageType.smt_Success)
                    If pWinFormLabel IsNot Nothing Then pWinFormLabel.Text = ProgBarText

                    tmpTable = IndexToCreate.Substring(0, IndexToCreate.IndexOf("."))
                    tmpIdxName = IndexToCreate.Substring(IndexToCreate.IndexOf(".") + 1)
                    dr = dtTable.Select("TableName='" & tmpTable & "' AND KeyName='" & tmpIdxName & "'")(0)

                    Dim UserKeyIndex As SAPquadaTec.UserKeysMD
                    UserKeyIndex = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserKeys)
                    ' The table name is upper-cased, matching the upper-cased lookups in
                    ' SearchWhatToDo.
                    UserKeyIndex.TableName = tmpTable.ToUpper
                    UserKeyIndex.KeyName = tmpIdxName
                    UserKeyIndex.Unique = IIf(dr.Item("UniqueKey") = "Y", SAPquadaTec.BoYesNoEnum.tYES, SAPquadaTec.BoYesNoEnum.tNO)

                    ' UKD1 rows with the same TableName and KeyID give the key's columns, filled
                    ' with the same fill-then-Add-between pattern as valid values.
                    tmpDRs = dtChildTable.Select("TableName='" & dr.Item("TableName") & "' AND KeyID=" & ObsaTix.Objets.GetVal(dr.Item("KeyID"), 0).ToString)
                    For idx As Integer = 0 To tmpDRs.Length - 1
                        UserKeyIndex.Elements.ColumnAlias = tmpDRs(idx).Item("ColAlias")
                        If idx < tmpDRs.Length - 1 Then UserKeyIndex.Elements.Add()
                    Next

                    Dim iRet As Integer = -99
                    iRet = UserKeyIndex.Add
                    If iRet <> 0 Then Throw New Exception("Impossible de créer l'index " & IndexToCreate & " : " & SBOcomp.GetLastErrorDescription())
                    If Marshal.IsComObject(UserKeyIndex) Then Marshal.ReleaseComObject(UserKeyIndex)

                    ProgCurrentRecNb += 1
                    If useB1PB Then ProgBar.Value = ProgCurrentRecNb
                    If pWinFormProgressBar IsNot Nothing Then pWinFormProgressBar.Value = ProgCurrentRecNb
                Next

                ' ProgBar was created only when useB1PB is True, so it is stopped and released
                ' under the same condition.
                If useB1PB Then
                    ProgBar.Stop()
                    If Marshal.IsComObject(ProgBar) Then Marshal.ReleaseComObject(ProgBar)
                End If

                If SBOapp IsNot Nothing Then
                    ' Restores the refresh setting only if it was on at the start, undoing the
                    ' switch made before the loops.
                    If _AutoRefresh Then SBOapp.MetadataAutoRefresh = _AutoRefresh
                End If

            End Sub


            ''' <summary>
            ''' Adds a form named "frmTemoin", turns metadata auto-refresh back on, then loops until
            ''' that form no longer exists. The status text tells the user to accept the UI
            ''' application's request to close all windows, which removes the form. A spinner frame
            ''' is shown about every 333 ms, and the method returns only once the form is gone.
            ''' </summary>
            Public Sub WaitForB1Notif()

                Dim sSpinnerFrames As String() = {"[|  ]", "[/  ]", "[-  ]", "[\  ]",
                                      "[ | ]", "[ / ]", "[ - ]", "[ \ ]",
                                      "[  |]", "[  /]", "[  -]", "[  \]"}
                Dim iFrame As Integer = 0

                AddLog("Attente de la notification par SAP de la prise en compte de ces modifications.", 4)

                Dim odummyform As SAPbouiCOM.Form = SBOforms.Add("frmTemoin", SAPbouiCOM.BoFormTypes.ft_Fixed)
                ' Placing the form far outside the visible area keeps it out of sight while its
                ' existence is polled.
                odummyform.Top = 8000
                odummyform.Left = 8000

                SBOapp.MetadataAutoRefresh = True

                While FormExists("frmTemoin") = True
                    iFrame += 1
                    ' The frame index wraps to 0 after the twelfth frame. It is incremented before
                    ' use, so the first frame shown is index 1.
                    If iFrame > sSpinnerFrames.Length - 1 Then iFrame = 0
                    SBOTools.StatusBarSetText(My.Application.Info.ProductName & " : Initialisation de la base... cliquez sur 'Oui' quand SAP vous demandera la fermeture de toutes les fenêtres... " & sSpinnerFrames(iFrame), SAPbouiCOM.BoMessageTime.bmt_Medium,
                              SAPbouiCOM.BoStatusBarMessageType.smt_Warning)
                    System.Threading.Thread.Sleep(333)
                End While

                SBOTools.StatusBarSetText(My.Application.Info.ProductName & " : Initialisation de la base terminée.", SAPbouiCOM.BoMessageTime.bmt_Medium,
                              SAPbouiCOM.BoStatusBarMessageType.smt_Success)

            End Sub


            ''' <summary>
            ''' With a non-empty pFileName, ds is rebuilt from that file; otherwise the definitions
            ''' already loaded are used. Returns True only when items were created. With
            ''' confirmation requested, a refusal triggers the add-on exit inside
            ''' GetUserConfirmation and a False result here.
            ''' </summary>
            Public Function DoCheckInstall(Optional ByVal pFileName As String = "",
                                           Optional ByVal pAskUserConfirmation As Boolean = True,
                                           Optional ByVal pWaitForB1Notif As Boolean = True,
                                           Optional ByVal pUseB1ProgressBar As Boolean = True,
                                           Optional ByVal pUseB1StatusBar As Boolean = True,
                                           Optional ByVal pWinFormProgressBar As System.Windows.Forms.ProgressBar = Nothing,
                                           Optional ByVal pWinFormLabel As System.Windows.Forms.Label = Nothing) As Boolean

                If pFileName <> "" Then

                    Init_ds()
                    LoadDefs(pFileName)

                End If

                If SearchWhatToDo() = True Then
                    If pAskUserConfirmation = False OrElse GetUserConfirmation(True) Then
                        DoWhatToDo(pUseB1ProgressBar, pUseB1StatusBar, pWinFormProgressBar, pWinFormLabel)
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If

                ' Skipped when nothing was created, because of the early returns above, and when no UI
                ' application is attached to be notified.
                If pWaitForB1Notif AndAlso SBOapp IsNot Nothing Then WaitForB1Notif()

                Return True

            End Function


        End Class
    End Class
End Class
