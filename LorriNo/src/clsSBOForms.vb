Imports SAPbouiCOM
Imports LorriNo.SBOTools
Imports ObsaTix.Objets

''' <summary>
''' Base for form wrappers: subclasses implement the event handlers and Load, and register
''' themselves in UI.Forms.htForms under FormUID so that Remove and Close can drop them again.
''' AutoManage is an optional helper that binds the form's user data sources to one user table.
''' </summary>
Public MustInherit Class clsSBOForms
    Friend Shared cptForm As Integer
    Public SBOForm As SAPbouiCOM.Form
    Public FormUID As String
    Public CFLAutoManaged As Boolean = False
    Public AutoManaged As Boolean = False
    Public PickerClicked As Boolean = False
    Public PickerClicked_ItemUID As String = ""
    Public PickerClicked_ColUID As String = ""
    Public PickerClicked_Row As Integer = 0
    Public AutoManage As clsAutoManage = Nothing
    Public MustOverride Sub ItemEvent(ByRef pEvent As Object, ByRef pBubbleEvent As Boolean)
    Public MustOverride Sub FormDataEvent(ByRef BusinessObjectInfo As Object, ByRef BubbleEvent As Boolean)
    Public MustOverride Sub MenuEvent(ByRef pVal As Object, ByRef BubbleEvent As Boolean)
    Public MustOverride Sub PickerEvent(ByVal pItemUID As String, ByVal pColUID As String, ByVal pRowUID As String)

    Public MustOverride Function Load(Optional ByVal pFormUID As String = "") As String
    Public Overridable Sub RightClickEvent(ByRef eventInfo As Object, ByRef BubbleEvent As Boolean)

    End Sub

    ''' <summary>
    ''' Only drops this wrapper from UI.Forms.htForms by FormUID. The form itself stays open, so
    ''' Close is the call that does both.
    ''' </summary>
    Public Sub Remove()
        UI.Forms.htForms.Remove(FormUID)
    End Sub

    ''' <summary>
    ''' Close runs before Remove. If SBOForm.Close throws, Remove is skipped, the wrapper stays
    ''' registered, and the exception is only logged at level 1, not rethrown.
    ''' </summary>
    Public Sub Close()
        Try
            SBOForm.Close()
            Remove()
        Catch ex As Exception
            AddLog(My.Application.Info.ProductName & " : Une exception non critique s'est produite lors du SBOForm.Close de la form " & FormUID & " : " & ex.Message & ex.StackTrace, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Maps each user data source of MyForm onto a field of the user table UserTable. A data source
    ''' UID "Code" or "Name" goes to the table's Code or Name, and any other UID X goes to the user
    ''' field "U_X" if that field exists. KeyField names the data source that identifies a record.
    ''' </summary>
    Public Class clsAutoManage
        Public MyForm As clsSBOForms
        Public UserTable As String
        Public KeyField As String = "Code"
        ''' <summary>
        ''' UniqueID of the first edit or combo item bound to KeyField. It is filled lazily by
        ''' CheckKeyField_ItemName and cached from then on.
        ''' </summary>
        Public KeyField_ItemName As String = ""
        Public CodeAuto As Boolean = True
        Public NameAuto As Boolean = True
        Public AutoSave As Boolean = True
        Public AutoNew As Boolean = True
        Public AutoSearch As Boolean = True
        Public AutoBrowse As Boolean = True
        Public FormType As String = ""
        ''' <summary>
        ''' Cache of the table's user field names, used as a set. It is built on first need and
        ''' never rebuilt, so fields added to the table later stay unknown to this instance.
        ''' </summary>
        Private htChampsTable As Hashtable

        ''' <summary>
        ''' Fills the cache only once. Save, Load and CheckSearchQuery all prefix "U_" to the data
        ''' source UID before looking it up, so a data source maps only if such a name is in this
        ''' set.
        ''' </summary>
        Private Sub CheckhtChampsTable()
            Dim tTable As SAPquadaTec.UserTable = SBOcomp.UserTables.Item(UserTable)
            Dim tUsrFields As SAPquadaTec.Fields = tTable.UserFields.Fields
            If htChampsTable Is Nothing Then
                htChampsTable = New Hashtable
                For tcpt As Integer = 0 To tUsrFields.Count - 1
                    htChampsTable.Add(tUsrFields.Item(tcpt).Name, tUsrFields.Item(tcpt).Name)
                Next
            End If
        End Sub

        ''' <summary>
        ''' The order of steps matters: MyForm must already hold its SBOForm, because FormType is
        ''' read from it. CheckKeyField_ItemName throws when no item is bound to KeyField, so the
        ''' constructor fails on such forms before the menus are enabled.
        ''' </summary>
        Public Sub New(ByVal pMyForm As clsSBOForms, ByVal pUserTable As String, Optional ByVal pKeyField As String = "Code")
            MyForm = pMyForm
            FormType = MyForm.SBOForm.TypeEx

            UserTable = pUserTable
            KeyField = pKeyField
            CheckKeyField_ItemName()
            EnableBrowseMenus()
        End Sub

        ''' <summary>
        ''' Writes the form's data sources to the table and returns the Update/Add result, or -1
        ''' when Code is empty and CodeAuto is off. It opens and commits its own transaction only
        ''' when none is running, so a caller's transaction is left for the caller to end.
        ''' </summary>
        Public Function Save() As Integer
            Dim ret As Integer

            Dim tUserDataSources As SAPbouiCOM.UserDataSources = MyForm.SBOForm.DataSources.UserDataSources
            Dim tTable As SAPquadaTec.UserTable = SBOcomp.UserTables.Item(UserTable)
            Dim tUsrFields As SAPquadaTec.Fields = tTable.UserFields.Fields
            Dim tTransInProgress As Boolean = SBOcomp.InTransaction
            If Not tTransInProgress Then StartTransaction("")
            Try

            LastErrorString = ""
            LastErrorSource = "clsAutoManage.Save"
            Dim tExists As Boolean = False
            ' When the key is Code, the record exists if GetByKey finds the Code typed on the
            ' form. Otherwise an empty Code is either generated or the save is refused.
            If KeyField = "Code" Then
                tExists = tTable.GetByKey(tUserDataSources.Item(KeyField).ValueEx)

                If Not tExists Then
                    tTable.Code = tUserDataSources.Item("Code").ValueEx
                    If tTable.Code = "" Then
                        If CodeAuto Then
                            ' Next code is the numeric maximum plus one, zero-padded to eight
                            ' digits. For example, a highest Code of 41 gives "00000042", and an
                            ' empty table gives "00000001". The value is written back to the form
                            ' so it shows the new key.
                            tTable.Code = Format(CInt(GetSelect("SELECT ISNULL(MAX(CAST(Code AS INT)),0)+1  FROM [@" & UserTable & "]")), "00000000")
                            tUserDataSources.Item("Code").ValueEx = tTable.Code
                        Else
                            ' This exit happens inside the Try. It rolls back only a transaction
                            ' this call started, then returns -1 with LastErrorString set.
                            If Not tTransInProgress Then EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack, True, 3, False, "Opération annulée")
                            LastErrorString = KeyField & " non renseigné."
                            Return -1
                        End If
                    End If
                End If
            Else
                ' For any other key, the record's Code is looked up through the Name column or the
                ' "U_" user field that holds the key value. An empty result means a new record,
                ' which gets a generated Code the same way as above.
                Dim tCode As String = GetSelect("SELECT Code FROM [@" & UserTable & "] WHERE [" & If(KeyField = "Name", "Name", "U_" & KeyField) & "]='" & StrClean(tUserDataSources.Item(KeyField).ValueEx, False) & "'")
                If tCode <> "" Then tExists = tTable.GetByKey(tCode) Else tExists = False
                If Not tExists Then
                    tCode = Format(CInt(GetSelect("SELECT ISNULL(MAX(CAST(Code AS INT)),0)+1  FROM [@" & UserTable & "]")), "00000000")
                    tTable.Code = tCode
                End If
            End If

            CheckhtChampsTable()

            Dim tUID, tValeX As String


            ' Every data source is copied. A UID with no matching user field is skipped without
            ' error. Data sources of date type are converted with DStr2Date before they are
            ' assigned.
            For tcpt As Integer = 0 To tUserDataSources.Count - 1
                tUID = tUserDataSources.Item(tcpt).UID
                tValeX = tUserDataSources.Item(tcpt).ValueEx
                If tUID = "Name" Then
                    tTable.Name = tValeX
                Else
                    tUID = "U_" & tUID
                    If htChampsTable.ContainsKey(tUID) Then
                        If tUserDataSources.Item(tcpt).DataType = BoDataType.dt_DATE Then
                            tUsrFields.Item(tUID).Value = DStr2Date(tValeX)
                        Else
                            tUsrFields.Item(tUID).Value = tValeX
                        End If
                    End If
                End If
            Next

            ' With NameAuto on, an empty Name falls back to the Code, for example "00000042".
            If tTable.Name = "" And NameAuto Then tTable.Name = tTable.Code

            If tExists Then ret = tTable.Update() Else ret = tTable.Add()

            If Not tTransInProgress Then EndTransaction(SAPquadaTec.BoWfTransOpt.wf_Commit, True, 3, False, "Opération annulée")
            Catch ex As Exception
                ' On any exception it rolls back only when this call opened the transaction and it
                ' is still open, then rethrows the original exception.
                If Not tTransInProgress AndAlso SBOcomp.InTransaction Then EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack, True, 3, False, "Opération annulée")
                Throw
            End Try


            Return ret
        End Function

        ''' <summary>
        ''' Resets every data source, setting types 0 to 7 to 0 and all others to "". Each one is
        ''' wrapped in its own Try so that one failing data source does not stop the rest from being
        ''' cleared.
        ''' </summary>
        Public Sub Clear()
            Dim tUserDataSources As SAPbouiCOM.UserDataSources = MyForm.SBOForm.DataSources.UserDataSources

            For tcpt As Integer = 0 To tUserDataSources.Count - 1
                Try
                    Dim tUserDataSource As UserDataSource = tUserDataSources.Item(tcpt)
                    Select Case tUserDataSource.DataType
                        Case 0, 1, 2, 3, 4, 5, 6, 7
                            tUserDataSource.ValueEx = 0
                        Case Else
                            tUserDataSource.ValueEx = ""
                    End Select
                Catch ex As Exception

                End Try
            Next
        End Sub

        ''' <summary>
        ''' Reads one record into the form. The key comes from pKeyVal or, when that is empty, from
        ''' the KeyField data source. It throws when no record matches, and returns False if any
        ''' single field failed to convert.
        ''' </summary>
        Public Function Load(Optional ByVal pKeyVal As String = "") As Boolean
            Dim tMyForm As SAPbouiCOM.Form = MyForm.SBOForm
            Dim tUserDataSources As SAPbouiCOM.UserDataSources = tMyForm.DataSources.UserDataSources
            Dim tTable As SAPquadaTec.UserTable = SBOcomp.UserTables.Item(UserTable)
            Dim tUsrFields As SAPquadaTec.Fields = tTable.UserFields.Fields
            Dim tret As Boolean = True

            Dim tKeyVal As String = pKeyVal
            If tKeyVal = "" Then tKeyVal = tUserDataSources.Item(KeyField).ValueEx
            ' A non-Code key is turned into the record's Code first. If no row matches, an empty
            ' Code reaches GetByKey and the exception below is raised.
            If KeyField <> "Code" Then
                tKeyVal = GetSelect("SELECT Code FROM [@" & UserTable & "] WHERE [" & If(KeyField = "Name", "Name", "U_" & KeyField) & "]='" & StrClean(tKeyVal, False) & "'")
            End If

            If Not tTable.GetByKey(tKeyVal) Then
                Throw New Exception("Impossible d'accéder à l'enregistrement " & pKeyVal & " : " & SBOcomp.GetLastErrorDescription)
            End If
            CheckhtChampsTable()

            ' The form stays frozen while the data sources are filled and OnAutoManageLoad runs,
            ' and is unfrozen afterwards.
            tMyForm.Freeze(True)

            Dim tUID, tVal As String
            Dim tUserDS As UserDataSource

            For tcpt As Integer = 0 To tUserDataSources.Count - 1
                tUserDS = tUserDataSources.Item(tcpt)
                tUID = tUserDS.UID
                If tUID = "Code" Then
                    tUserDS.ValueEx = tTable.Code
                ElseIf tUID = "Name" Then
                    tUserDS.ValueEx = tTable.Name
                Else
                    tUID = "U_" & tUID
                    If htChampsTable.ContainsKey(tUID) Then
                        tVal = ""
                        Try
                            tVal = tUsrFields.Item(tUID).Value
                            Select Case tUserDS.DataType
                                Case 10
                                    ' For type 10, a value of "00:00:00" shows as an empty field.
                                    ' Anything else goes through CDate and Date2Str.
                                    If tVal = "00:00:00" Then
                                        tUserDS.ValueEx = ""
                                    Else
                                        tUserDS.ValueEx = Date2Str(CDate(tVal))
                                    End If
                                Case 0, 1, 2, 3, 4, 5, 6, 7
                                    ' Types 0 to 7 are passed through xVal and Str, and Trim
                                    ' removes the leading space that Str puts before non-negative
                                    ' numbers.
                                    tVal = Trim(Str(xVal(tVal)))
                                    tUserDS.ValueEx = tVal
                                Case Else
                                    tUserDS.ValueEx = tVal
                            End Select
                        Catch ex As Exception
                            LastErrorString = ex.Message
                            LastErrorSource = ex.StackTrace
                            SetStatusBarMessage(My.Application.Info.ProductName & " : " & FormType & "." & tUID & "='" & tVal & "' : " & ex.Message & ex.StackTrace, 20, True)
                            tret = False
                        End Try
                    End If
                End If
            Next

            ' The mode is forced to OK after the data sources are set, so a freshly loaded record
            ' does not appear as edited.
            If MyForm.SBOForm.Mode <> BoFormMode.fm_OK_MODE Then
                MyForm.SBOForm.Mode = BoFormMode.fm_OK_MODE
            End If
            ' Subclasses get the overall success flag here, while the form is still frozen.
            MyForm.OnAutoManageLoad(tret)
            MyForm.SBOForm.Freeze(False)

            Try

                ' Once a record is loaded, the key item is made inactive and disabled so the key
                ' cannot be edited. A failure here is only logged at level 2 and does not change
                ' the result.
                CheckKeyField_ItemName()
                With tMyForm.Items.Item(KeyField_ItemName)
                    .Specific.Active = False
                    .Enabled = False
                End With
            Catch ex As Exception
                AddLog(My.Application.Info.ProductName & " : " & MyForm.SBOForm.TypeEx & ".AutoManage.Load : " & ex.Message & ex.StackTrace, 2)
            End Try

            Return tret
        End Function

        Private Sub oldSearchAndLoad()
            Dim tUserDataSources As SAPbouiCOM.UserDataSources = MyForm.SBOForm.DataSources.UserDataSources
            Dim tTable As SAPquadaTec.UserTable = SBOcomp.UserTables.Item(UserTable)
            Dim tUsrFields As SAPquadaTec.Fields = tTable.UserFields.Fields
            Dim htChmpTable As New Hashtable

            For tCpt = 0 To tUsrFields.Count - 1
                htChmpTable.Add(tUsrFields.Item(tCpt).Name, tUsrFields.Item(tCpt).Name)
            Next
            Dim tSelect, tWhere As String
            tSelect = "SELECT Code, "
            tWhere = " FROM [@" & UserTable & "] WHERE 1=1 "
            Dim tUID, tValeX As String
            For tcpt As Integer = 0 To tUserDataSources.Count - 1
                tUID = tUserDataSources.Item(tcpt).UID
                tValeX = tUserDataSources.Item(tcpt).ValueEx
                tValeX = Recherche2SQL(StrClean(tValeX, False))
                If tUID = "Code" Then
                    If tValeX <> "" Then tWhere &= " AND Code LIKE '" & tValeX & "'"
                ElseIf tUID = "Name" Then
                    tSelect &= "Name, "
                    If tValeX <> "" Then tWhere &= " AND Name LIKE '" & tValeX & "'"
                Else
                    tUID = "U_" & tUID
                    If htChmpTable.Contains(tUID) Then
                        tSelect &= "[" & tUID & "], "
                        If tValeX <> "%" And tValeX <> "" Then tWhere &= " AND [" & tUID & "] LIKE '" & tValeX & "'"
                    End If
                End If
            Next
            Dim tSQL As String = tSelect.Substring(0, tSelect.Length - 2) & tWhere

            Dim tRs As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            tRs.DoQuery(tSQL)
            If tRs.RecordCount = 1 Then
                Dim tKey As String
                If KeyField = "Code" Then
                    tKey = tRs.Fields.Item("Code").Value
                Else
                    tKey = tRs.Fields.Item("U_" & KeyField).Value
                End If
                If System.Runtime.InteropServices.Marshal.IsComObject(tRs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(tRs)
                Load(tKey)
            ElseIf tRs.RecordCount > 1 Then
                If System.Runtime.InteropServices.Marshal.IsComObject(tRs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(tRs)
                Dim tUID2 As String = UI.Forms.LoadFromXML("frmSelect.srf", "")
                Dim tdlg As SAPbouiCOM.Form = SBOforms.Item(tUID2)
                tdlg.Title = "Recherche " & MyForm.SBOForm.Title
                CType(tdlg.Items.Item("ZeGrid").Specific, SAPbouiCOM.Grid).DataTable.ExecuteQuery(tSQL)
            Else
                SetStatusBarMessage(My.Application.Info.ProductName & " : " & MyForm.SBOForm.Title & " : Aucun enregistrement trouvé.", 5, False)
            End If
        End Sub

        ''' <summary>
        ''' Opens the picker of the key field. It first makes sure that the key item is known and
        ''' that the search query exists. The key item must be an EditText, or the CType fails.
        ''' </summary>
        Public Sub Search()
            Dim tBtn As String = "Search " & FormType
            Dim tEditTxt As SAPbouiCOM.EditText
            CheckKeyField_ItemName()
            CheckSearchQuery()
            tEditTxt = CType(MyForm.SBOForm.Items.Item(KeyField_ItemName).Specific, SAPbouiCOM.EditText)
            tEditTxt.ClickPicker()
        End Sub

        ''' <summary>
        ''' Builds the search query only when pForceRebuild is set or no OUQR row has the QName
        ''' "Search " &amp; FormType. Each edit or combo bound to Code, Name or a known user field
        ''' adds one column and one filter.
        ''' </summary>
        Public Sub CheckSearchQuery(Optional ByVal pForceRebuild As Boolean = False)
            Dim BtnSearchID As String = StrClean("Search " & FormType, False)
            If pForceRebuild OrElse GetSelect("SELECT 1 FROM OUQR WHERE QName='" & BtnSearchID & "'") <> "1" Then
                CheckhtChampsTable()
                Dim SQL_Select As String = "SELECT " & KeyField
                Dim SQL_Where As String = " FROM [@" & UserTable & "] WHERE 1=1"
                Dim tUserDataSource As UserDataSource
                With MyForm.SBOForm
                    Dim tItems As Items = .Items
                    Dim tItem As Item
                    For i As Integer = 0 To tItems.Count - 1
                        tItem = tItems.Item(i)
                        Dim tItemType As BoFormItemTypes = tItem.Type
                        Dim tDS As String = ""
                        Try
                            Select Case tItemType
                                Case BoFormItemTypes.it_EDIT
                                    tDS = CType(tItem.Specific, SAPbouiCOM.EditText).DataBind.Alias
                                Case BoFormItemTypes.it_COMBO_BOX
                                    tDS = CType(tItem.Specific, SAPbouiCOM.ComboBox).DataBind.Alias
                            End Select
                        Catch ex As Exception
                        End Try
                        Dim tFieldName As String
                        If tDS = "Code" OrElse tDS = "Name" Then
                            tFieldName = tDS
                        Else
                            tFieldName = "U_" & tDS
                        End If
                        If tDS <> "" AndAlso (tDS = "Code" OrElse tDS = "Name" OrElse htChampsTable.ContainsKey(tFieldName)) Then
                            ' The key column is already first in the select list, so it is not
                            ' repeated.
                            If tDS <> KeyField Then SQL_Select &= ", " & tFieldName
                            tUserDataSource = .DataSources.UserDataSources.Item(tDS)
                            Select Case tUserDataSource.DataType
                                Case 0, 1, 2, 3, 4, 5, 6, 7
                                    ' The filter reads the item's current value through a
                                    ' $[$UniqueID...] token. Numeric types use the NUMBER form and
                                    ' are skipped when that value is 0, and other types are
                                    ' skipped when it is empty.
                                    Dim tNum As String = "$[$" & tItem.UniqueID & ".0.NUMBER]"
                                    ' Stars typed by the user are removed and the value is wrapped
                                    ' in % signs. For example, "ab*" matches any value containing
                                    ' "ab".
                                    SQL_Where &= " AND ((" & tNum & "=0) OR ([" & tFieldName & "] LIKE '%'+REPLACE(" & tNum & ", '*','')+'%'))"
                                Case Else
                                    Dim tStr As String = "$[$" & tItem.UniqueID & ".0.0]"
                                    SQL_Where &= " AND ((ISNULL(" & tStr & ",'')='') OR ([" & tFieldName & "] LIKE '%'+REPLACE(" & tStr & ", '*','')+'%'))"
                            End Select
                        End If
                    Next
                End With
                Dim SqlStr As String = SQL_Select & SQL_Where
                AddLog(My.Application.Info.ProductName & " : (re)Build " & BtnSearchID & " = " & SqlStr, 5)
                ' Hands the query to CheckFormatedSearch under the same name that is tested
                ' against OUQR above, together with FormType and the key item's UID.
                CheckFormatedSearch("IXVINOR_SBOTools", BtnSearchID, SqlStr, FormType, KeyField_ItemName, "-1", Nothing, pForceRebuild)
            End If
        End Sub

        ''' <summary>
        ''' Scans the items in order and keeps the first edit or combo whose DataBind alias equals
        ''' KeyField. Items of other types are never matched. It throws when none is found and does
        ''' nothing once a name is cached.
        ''' </summary>
        Public Sub CheckKeyField_ItemName()
            If KeyField_ItemName = "" Then
                Dim tItems As SAPbouiCOM.Items = MyForm.SBOForm.Items
                Dim cpt As Integer = 0
                Dim bTrouve As Boolean = False
                Dim tItem As Item = Nothing
                While cpt < tItems.Count AndAlso Not bTrouve
                    tItem = tItems.Item(cpt)
                    Select Case tItem.Type
                        Case BoFormItemTypes.it_EDIT
                            bTrouve = CType(tItem.Specific, SAPbouiCOM.EditText).DataBind.Alias = KeyField
                        Case BoFormItemTypes.it_COMBO_BOX
                            bTrouve = CType(tItem.Specific, SAPbouiCOM.ComboBox).DataBind.Alias = KeyField
                    End Select
                    cpt += 1
                End While
                If bTrouve Then
                    KeyField_ItemName = tItem.UniqueID
                Else
                    Throw New Exception("Impossible de trouver un item associé à la datasource " & KeyField)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Switches four form menus on or off together. The constructor calls it with the default
        ''' value True.
        ''' </summary>
        Public Sub EnableBrowseMenus(Optional ByVal pEnable As Boolean = True)
            MyForm.SBOForm.EnableMenu("1290", pEnable)
            MyForm.SBOForm.EnableMenu("1289", pEnable)
            MyForm.SBOForm.EnableMenu("1288", pEnable)
            MyForm.SBOForm.EnableMenu("1291", pEnable)
        End Sub

        ''' <summary>
        ''' The browse methods compare the key column, which is Name or "U_"+KeyField when the key
        ''' is not Code, and pass the found value to Load, which maps it back to a Code. MoveFirst
        ''' skips rows whose key is empty.
        ''' </summary>
        Public Sub MoveFirst()
            Dim tFldName As String = KeyField
            If KeyField <> "Code" And KeyField <> "Name" Then tFldName = "U_" & KeyField
            Load(GetSelect("SELECT MIN([" & tFldName & "]) FROM [@" & UserTable & "] WHERE ISNULL([" & tFldName & "],'')<>''"))
        End Sub

        ''' <summary>
        ''' Goes to the largest key below the one on the form. When nothing is smaller, it wraps
        ''' around to MoveLast.
        ''' </summary>
        Public Sub MovePrevious()
            Dim tFldName As String = KeyField
            If KeyField <> "Code" And KeyField <> "Name" Then tFldName = "U_" & KeyField
            Dim tCode As String = GetSelect("SELECT MAX([" & tFldName & "]) FROM [@" & UserTable & "] WHERE [" & tFldName & "]<'" & StrClean(MyForm.SBOForm.DataSources.UserDataSources.Item(KeyField).ValueEx, False) & "'")
            If tCode <> "" Then Load(tCode) Else MoveLast()
        End Sub
        ''' <summary>
        ''' Goes to the smallest key above the one on the form. When nothing is larger, it wraps
        ''' around to MoveFirst.
        ''' </summary>
        Public Sub MoveNext()
            Dim tFldName As String = KeyField
            If KeyField <> "Code" And KeyField <> "Name" Then tFldName = "U_" & KeyField
            Dim tCode As String = GetSelect("SELECT MIN([" & tFldName & "]) FROM [@" & UserTable & "] WHERE [" & tFldName & "]>'" & StrClean(MyForm.SBOForm.DataSources.UserDataSources.Item(KeyField).ValueEx, False) & "'")
            If tCode <> "" Then Load(tCode) Else MoveFirst()
        End Sub
        ''' <summary>
        ''' Unlike MoveFirst, this method does not filter out empty keys.
        ''' </summary>
        Public Sub MoveLast()
            Dim tFldName As String = KeyField
            If KeyField <> "Code" And KeyField <> "Name" Then tFldName = "U_" & KeyField
            Load(GetSelect("SELECT MAX([" & tFldName & "]) FROM [@" & UserTable & "]"))
        End Sub
    End Class

    ''' <summary>
    ''' Hook called by AutoManage.Load after the fields are filled, with False if any field failed
    ''' to convert. The base version does nothing.
    ''' </summary>
    Public Overridable Sub OnAutoManageLoad(ByVal pLoadOk As Boolean)

    End Sub
End Class
