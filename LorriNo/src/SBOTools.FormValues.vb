' Shared helpers of the SBOTools class for SAP Business One add-ons: lookups of user-defined field
' metadata in the CUFD table, searches over the open-forms collection SBOforms, and readers and
' writers for form items and user data sources. All of them depend on SBOforms and, for queries,
' on SBOcomp, which this file reads but never sets. The three UDF lookups normalise table and
' column names the same way, run one query, copy the result and then release the recordset COM
' object. The item accessors find the form by UniqueID and the item by UID, then cast Specific to
' the expected control type. Failures go to the status bar and yield an empty string or False, and
' the data source accessors also fill the shared LastError fields. WaitForm polls FormTypeExists
' or the active form until a deadline passes.
Imports ObsaTix.Objets

Partial Public Class SBOTools

    ''' <summary>
    ''' Retourne la valeur de DESCRIPTION d'un UDF IXVINOR ou OPT1 depuis son NOM SQL
    ''' </summary>
    Public Shared Function GetUDFDescription(ByVal pTable As String, ByVal pNomUDF As String) As String
        ' Reads the Descr column of CUFD for one user-defined field and returns Nothing when no
        ' row matches, so callers must test for Nothing rather than for an empty string.
        Dim _rst As SAPquadaTec.Recordset
        Dim _res As String
        Dim _nomTable As String
        Dim _nomColonne As String

        ' Table names starting with IXVINOR or OPT1 get the "@" prefix. For example, "ixvinor_x"
        ' becomes "@IXVINOR_X".
        _nomTable = pTable.ToUpper
        If _nomTable.StartsWith("IXVINOR") OrElse _nomTable.StartsWith("OPT1") Then
            _nomTable = "@" & _nomTable
        End If
        ' The column name is upper-cased, trimmed and stripped of a leading U_ before it is
        ' compared with AliasID; for example " u_Price " becomes "PRICE", and "PRICE" passed
        ' directly gives the same lookup.
        _nomColonne = pNomUDF.ToUpper.Trim
        If _nomColonne.StartsWith("U_") Then
            _nomColonne = _nomColonne.Substring(2)
        End If

        _rst = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        ' Both sides of each comparison go through UPPER, so the match ignores case; both names
        ' pass through StrClean before being placed inside the quoted literals.
        _rst.DoQuery("SELECT ""Descr"" FROM CUFD WHERE UPPER(""TableID"")=UPPER('" & StrClean(_nomTable, False) & "') AND UPPER(""AliasID"")=UPPER('" & StrClean(_nomColonne, False) & "') ")
        If _rst.EoF Then _res = Nothing Else _res = _rst.Fields.Item(0).Value

        ' The recordset is released only after its field value has been copied into _res, so the
        ' read must stay before this line.
        If System.Runtime.InteropServices.Marshal.IsComObject(_rst) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(_rst)

        Return _res
    End Function

    ''' <summary>
    ''' Returns SizeID from CUFD for the field, or -1 when nothing matches; names are normalised as
    ''' in GetUDFDescription, so "u_Qty" and "QTY" look up the same row.
    ''' </summary>
    Public Shared Function GetUDFSize(ByVal pTable As String, ByVal pNomUDF As String) As Integer
        Dim _rst As SAPquadaTec.Recordset
        Dim _res As Integer
        Dim _nomTable As String
        Dim _nomColonne As String

        _nomTable = pTable.ToUpper
        ' As in GetUDFDescription, names starting with IXVINOR or OPT1 get the "@" prefix.
        If _nomTable.StartsWith("IXVINOR") OrElse _nomTable.StartsWith("OPT1") Then _nomTable = "@" & _nomTable
        _nomColonne = pNomUDF.ToUpper.Trim
        If _nomColonne.StartsWith("U_") Then _nomColonne = _nomColonne.Substring(2)
        _rst = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        _rst.DoQuery("SELECT ""SizeID"" FROM ""CUFD"" WHERE UPPER(""TableID"")=UPPER('" & _
        StrClean(_nomTable, False) & "') AND UPPER(""AliasID"")=UPPER('" & StrClean(_nomColonne, False) & "')")
        ' The -1 sentinel lets callers tell a missing field from any stored size; the field value
        ' is converted implicitly to Integer.
        If _rst.EoF Then _res = -1 Else _res = _rst.Fields.Item(0).Value

        If System.Runtime.InteropServices.Marshal.IsComObject(_rst) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(_rst)

        Return _res
    End Function

    ''' <summary>
    ''' Same lookup as GetUDFSize but reads FieldID, again returning -1 when the table and alias
    ''' pair has no row.
    ''' </summary>
    Public Shared Function GetFieldID(ByVal pTable As String, ByVal pNomUDF As String) As Integer
        Dim _rst As SAPquadaTec.Recordset
        Dim _res As Integer
        Dim _nomTable As String
        Dim _nomColonne As String

        _nomTable = pTable.ToUpper
        If _nomTable.StartsWith("IXVINOR") OrElse _nomTable.StartsWith("OPT1") Then _nomTable = "@" & _nomTable
        _nomColonne = pNomUDF.ToUpper.Trim
        If _nomColonne.StartsWith("U_") Then _nomColonne = _nomColonne.Substring(2)
        _rst = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        _rst.DoQuery("SELECT ""FieldID"" FROM ""CUFD"" WHERE UPPER(""TableID"")=UPPER('" & StrClean(_nomTable, False) & "') AND UPPER(""AliasID"")=UPPER('" & StrClean(_nomColonne, False) & "')")
        If _rst.EoF Then _res = -1 Else _res = _rst.Fields.Item(0).Value

        If System.Runtime.InteropServices.Marshal.IsComObject(_rst) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(_rst)

        Return _res
    End Function

    ''' <summary>
    ''' Teste l'existence d'une fenêtre SBO du type spécifié pFormType (Recherche par UniqueID et PAS par Uniquecount)
    ''' </summary>
    ''' <param name="pFormUID">UniqueID du form</param>
    Public Shared Function FormExists(ByVal pFormUID As String) As Boolean
        Dim _i As Integer = 0
        ' Sans formulaire ouvert, Item(0) lèverait une exception.
        If SBOforms.Count = 0 Then Return False
        ' The loop stops at the first form whose UniqueID matches or at the last index, so the
        ' final comparison decides; with three forms and no match, _i stops at 2 and the test on
        ' item 2 returns False.
        While SBOforms.Count - 1 > _i And SBOforms.Item(_i).UniqueID <> pFormUID
            _i += 1
        End While
        Return SBOforms.Item(_i).UniqueID = pFormUID
    End Function

    ''' <summary>
    ''' Teste l'existence d'une fenêtre SBO du type spécifié pFormType
    ''' </summary>
    ''' <param name="pFormType">UniqueID du form</param>
    Public Shared Function FormTypeExists(ByVal pFormType As String) As Boolean
        Dim _i As Integer = 0

        If SBOforms.Count = 0 Then Return False
        ' Same scan as FormExists, but on TypeEx, compared as plain strings and therefore
        ' case-sensitively.
        While SBOforms.Count - 1 > _i And SBOforms.Item(_i).TypeEx <> pFormType
            _i += 1
        End While

        Return SBOforms.Item(_i).TypeEx = pFormType
    End Function

    ''' <summary>
    ''' Revoit le plus recent element de type pFormTppe present dans l'objet SBOforms
    ''' </summary>
    ''' <param name="pFormType">type du Form recherche.</param>
    ''' <remarks>La fenetre recherche n'est pas forcement la fenetre active.</remarks>
    Public Shared Function GetLastFormByType(ByVal pFormType As String) As SAPbouiCOM.Form
        Dim _indice As Integer = 0
        Dim _indicetype As Integer = 0
        Dim _formfound As SAPbouiCOM.Form = Nothing

        ' Counts every open form whose TypeEx equals pFormType; that count is then used as the
        ' type count, so three open forms of type "139" lead to GetFormByTypeAndCount(139, 3).
        While _indice < SBOforms.Count
            If SBOforms.Item(_indice).TypeEx = pFormType Then
                _indicetype += 1
            End If
            _indice += 1
        End While
        ' CInt requires pFormType to be numeric text; a non-numeric type raises
        ' InvalidCastException, which this method does not catch.
        _formfound = SBOforms.GetFormByTypeAndCount(CInt(pFormType), _indicetype)
        Return _formfound
    End Function

    ''' <summary>
    ''' Attend toujours la présence d'une fenêtre SBO du type spécifié par la variable pFormType
    ''' </summary>
    ''' <param name="pFormType">pFormType : type du Form recherche.</param>
    ''' <param name="pActive">pActive : True pour que la fenetre soit aussi ETRE L'ACTIVE; False sinon (valeur par defaut.)</param>
    ''' <param name="pTimeOut">pTimeOut : Temps d'attente en secondes (5 par defaut)</param>
    Public Shared Function WaitForm(ByVal pFormType As String, Optional ByVal pActive As Boolean = False, Optional ByVal pTimeOut As Integer = 5)
        Dim _exists As Boolean
        Dim _TimeStart = Date.Now
        ' The deadline is fixed once from the start time, so with the default of 5 the loop gives
        ' up five seconds after the call, however long each pass takes.
        Dim _TimeEnd = _TimeStart.AddSeconds(pTimeOut)
        Dim _msg As String

        While Date.Now <= _TimeEnd
            ' DoEvents lets the Windows message loop run on each pass, so UI events that open or
            ' activate the awaited form can be handled while this loop spins.
            System.Windows.Forms.Application.DoEvents()
            If pActive Then
                ' With pActive only the current SboActiveForm counts; AndAlso skips reading TypeEx
                ' when SboActiveForm is Nothing.
                _exists = (Not SboActiveForm Is Nothing AndAlso SboActiveForm.TypeEx = pFormType)
            Else
                _exists = FormTypeExists(pFormType)
            End If
            If _exists Then Return True
        End While

        ' For type "139" with pActive True and 5 seconds, the message ends as "active de type 139
        ' a expiré. (TimeOut=5 secondes)"; it is logged as an error before False is returned.
        _msg = "L'attente d'une fenêtre "
        If pActive Then _msg += "active "
        _msg += "de type " & pFormType & " a expiré. (TimeOut=" & pTimeOut.ToString & " secondes)"
        AddLog(_msg, SboLogType.MESSAGE_ERREUR)
        Return False
    End Function

    ''' <summary>
    ''' Determine l'existence d'un DBDatasource (table réelle) dans un formulaire spécifique
    ''' </summary>
    ''' <param name="pFormUID">UniqueID du formulaire</param>
    ''' <param name="pDBDatasource">Nom de la Table</param>
    ''' <remarks>Le nom du Datasource doit etre sans le prefixe arobase.</remarks>
    Public Shared Function DBSourceExists(ByVal pFormUID As String, ByVal pDBDatasource As String) As Boolean
        Dim i As Integer
        ' An empty collection returns False before Item(0) is read; an unknown pFormUID is not
        ' caught here.
        If SBOforms.Item(pFormUID).DataSources.DBDataSources.Count = 0 Then Return False
        i = 0
        ' Same scan pattern as FormExists; both names are upper-cased and trimmed, so a TableName
        ' of "ixvinor_x " matches "IXVINOR_X".
        While SBOforms.Item(pFormUID).DataSources.DBDataSources.Count - 1 > i And _
        SBOforms.Item(pFormUID).DataSources.DBDataSources.Item(i).TableName.ToUpper.Trim <> pDBDatasource.ToUpper.Trim
            i += 1
        End While
        Return SBOforms.Item(pFormUID).DataSources.DBDataSources.Item(i).TableName.ToUpper.Trim = pDBDatasource.ToUpper.Trim
    End Function

    ''' <summary>
    ''' Retourne l'index d'une colonne (champ SQL) d'un recordset en fonction de son nom
    ''' </summary>
    ''' <param name="pName">Nom du champ</param>
    ''' <param name="pTb">Recordset a explorer</param>
    ''' <returns>Positif ou nul -> Index de la colonne, Sinon non trouve</returns>
    ''' <remarks>si le recordset contient plusieurs colonnes de meme nom en provenance de
    ''' plusieurs table, utiliser le format suivant pName="NOMTABLE.COLONNE" pour distinguer la colonne souhaitee.
    ''' Sinon utiliser format tourne.</remarks>
    Public Shared Function GetFieldIndex(ByVal pName As String, ByVal pTb As SAPquadaTec.Recordset) As Integer
        Dim _i As Integer
        Dim _table, _name As String

        ' A dot after the first character splits the name into table and column, so "T1.CODE"
        ' gives table "T1" and name "CODE"; a name starting with a dot is not split and is
        ' compared whole.
        If pName.IndexOf(".") > 0 Then
            _table = pName.Substring(0, pName.IndexOf(".")).ToUpper
            _name = pName.Substring(pName.IndexOf(".") + 1).ToUpper
        Else
            _table = ""
            _name = pName.ToUpper
        End If

        For _i = 0 To pTb.Fields.Count - 1
            ' With an empty _table any LinkedTable passes and the first column with that name
            ' wins; otherwise LinkedTable must also match, ignoring case. Or evaluates both sides,
            ' so LinkedTable is read in every pass.
            If (pTb.Fields.Item(_i).LinkedTable.ToUpper = _table Or _table = "") And pTb.Fields.Item(_i).Name.ToUpper = _name Then
                Return _i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Retourn la valeur de l'item (Texte ou Code pour les combo) de type quelconque
    ''' </summary>
    ''' <param name="pItemUID">UID de l'item concerne</param>
    ''' <returns>Chaine de caracteres.</returns>
    Public Shared Function GetValItem(ByVal pFormUID As String, ByVal pItemUID As String) As String
        Dim _item As SAPbouiCOM.Item = Nothing
        Dim ex As Exception

        Try
            _item = SBOforms.Item(pFormUID).Items.Item(pItemUID)
            ' Dispatches on the item type; a check box yields "True" or "False" through CStr, and
            ' any type not listed yields "" without an error.
            Select Case _item.Type
                Case SAPbouiCOM.BoFormItemTypes.it_STATIC
                    Return GetValStaticText(pFormUID, pItemUID)

                Case SAPbouiCOM.BoFormItemTypes.it_EDIT
                    Return GetValEditText(pFormUID, pItemUID)

                Case SAPbouiCOM.BoFormItemTypes.it_BUTTON
                    Return GetValButton(pFormUID, pItemUID)

                Case SAPbouiCOM.BoFormItemTypes.it_CHECK_BOX
                    Return CStr(GetValCheckBox(pFormUID, pItemUID))

                Case SAPbouiCOM.BoFormItemTypes.it_COMBO_BOX
                    Return GetValComboBox(pFormUID, pItemUID)

                Case SAPbouiCOM.BoFormItemTypes.it_OPTION_BUTTON
                    Return GetValOption(pFormUID, pItemUID)

                Case Else
                    Return ""
            End Select
        Catch ex
            ' Each getter catches its own errors, so this branch mainly sees an unknown form or
            ' item UID; the message goes to the status bar and the result is "".
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            Return ""
        End Try
    End Function

    Public Shared Function GetValEditText(ByVal pFormUID As String, ByVal pItemUID As String) As String
        Dim _et As SAPbouiCOM.EditText

        Try
            ' Specific is converted implicitly to EditText; an item of another type fails the
            ' conversion and ends in the Catch with "".
            _et = SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific
            Return _et.Value.ToString
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            Return ""
        End Try
    End Function

    Public Shared Function GetValStaticText(ByVal pFormUID As String, ByVal pItemUID As String) As String
        Dim _et As SAPbouiCOM.StaticText

        Try
            _et = SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific
            Return _et.Caption.ToString
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            Return ""
        End Try
    End Function

    Public Shared Function GetValButton(ByVal pFormUID As String, ByVal pItemUID As String) As String
        Dim _bt As SAPbouiCOM.Button

        Try
            ' A button has no value, so its caption is returned instead.
            _bt = SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific
            Return _bt.Caption.ToString
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            Return ""
        End Try
    End Function

    Public Shared Function GetValComboBox(ByVal pFormUID As String, ByVal pItemUID As String) As String
        Dim _cb As SAPbouiCOM.ComboBox

        Try
            _cb = SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific
            ' An empty selection gives "" instead of failing on Nothing; otherwise the selected
            ' entry's Value is returned, not its Description.
            If _cb.Selected Is Nothing Then Return ""
            Return _cb.Selected.Value
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            Return ""
        End Try
    End Function

    Public Shared Function GetValCheckBox(ByVal pFormUID As String, ByVal pItemUID As String) As Boolean
        Dim _cb As SAPbouiCOM.CheckBox

        Try
            _cb = SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific
            Return _cb.Checked
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            Return False
        End Try
    End Function

    Public Shared Function GetValOption(ByVal pFormUID As String, ByVal pItemUID As String) As String
        Dim _et As SAPbouiCOM.OptionBtn

        Try
            _et = SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific
            ' The value comes from the user data source named by the button's DataBind.Alias, not
            ' from the button itself, so option buttons bound to the same alias all return the
            ' same value.
            Return SBOforms.Item(pFormUID).DataSources.UserDataSources.Item(_et.DataBind.Alias).Value.ToString
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            Return ""
        End Try
    End Function

    Public Shared Function GetValDataSource(ByVal pFormUID As String, ByVal pBindAlias As String, Optional ByVal pShowError As Boolean = True) As String
        Try
            Return SBOforms.Item(pFormUID).DataSources.UserDataSources.Item(pBindAlias).Value.ToString
        Catch ex As Exception
            ' Unlike the item getters, a failure also records -1, the message and a source such as
            ' "SBOTools.GetValDataSource(F1,UD_1)" in the shared LastError fields; pShowError
            ' False still records them but keeps the status bar silent.
            LastErrorNum = -1
            LastErrorString = ex.Message
            LastErrorSource = String.Concat("SBOTools.GetValDataSource(", pFormUID, ",", pBindAlias, ")")
            If pShowError Then
                StatusBarSetText(String.Concat(LastErrorSource, " : ", LastErrorString),
                SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            End If
            Return ""
        End Try
    End Function

    Public Shared Sub SetValEditText(ByVal pFormUID As String, ByVal pItemUID As String, _
                                     ByVal pStr As String, Optional ByVal UseAsyncMethod As Boolean = False)
        Dim t As System.Threading.Thread
        Dim AsyncSetString As clsAsynchronous

        Try
            ' The asynchronous path hands the values to a new clsAsynchronous, starts its SetVal
            ' on a separate thread and returns at once; the value may not be set yet, and failures
            ' on that thread do not reach this Catch.
            If UseAsyncMethod Then
                AsyncSetString = New clsAsynchronous
                AsyncSetString.FormUID = pFormUID
                AsyncSetString.ItemUID = pItemUID
                AsyncSetString.Val = pStr
                t = New System.Threading.Thread(AddressOf AsyncSetString.SetVal)
                t.Start()
                Return
            End If
            ' The synchronous path casts Specific to EditText, so a non-edit item ends in the
            ' status bar message.
            CType(SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific, SAPbouiCOM.EditText).Value = pStr
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
        End Try
    End Sub

    Public Shared Sub SetValEditText(ByVal pFormUID As String, _
                                        ByVal pItemUID As String, ByVal pColUID As String, _
                                        ByVal pRowUID As Integer, ByVal pStr As String, _
                                        Optional ByVal UseAsyncMethod As Boolean = False, Optional ByVal AsyncDelay As Long = 0)
        Dim t As System.Threading.Thread
        Dim AsyncSetString As clsAsynchronous


        Try
            ' Same handoff as the single-item overload, plus the column, the row and AsyncDelay,
            ' which defaults to 0, passed as DelayBeforeSet.
            If UseAsyncMethod Then
                AsyncSetString = New clsAsynchronous
                AsyncSetString.FormUID = pFormUID
                AsyncSetString.ItemUID = pItemUID
                AsyncSetString.ColUID = pColUID
                AsyncSetString.RowUID = pRowUID
                AsyncSetString.Val = pStr
                AsyncSetString.DelayBeforeSet = AsyncDelay
                t = New System.Threading.Thread(AddressOf AsyncSetString.SetVal)
                t.Start()
                Return
            End If
            ' The synchronous path walks from the matrix item to the column, then to the cell at
            ' pRowUID, and writes through that cell's EditText.
            CType(CType(SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific, SAPbouiCOM.Matrix).Columns.Item(pColUID).Cells.Item(pRowUID).Specific, SAPbouiCOM.EditText).Value = pStr
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
        End Try
    End Sub

    Public Shared Sub SetValCheckBox(ByVal pFormUID As String, ByVal pItemUID As String, ByVal pVal As Boolean)
        Dim _bt As SAPbouiCOM.CheckBox

        Try
            _bt = SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific
            _bt.Checked = pVal
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
        End Try
    End Sub

    Public Shared Sub SetValOption(ByVal pFormUID As String, ByVal pItemUID As String, ByVal pVal As String)
        Dim _et As SAPbouiCOM.OptionBtn

        Try
            _et = SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific
            ' The button is selected only when pVal equals ValOn exactly; with ValOn "2", the
            ' value "2" selects it, while "02" or "1" sets Selected to False.
            _et.Selected = CBool(pVal = _et.ValOn)
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
        End Try
    End Sub

    Public Shared Sub SetValOption(ByVal pFormUID As String, ByVal pItemUID As String, ByVal pVal As Boolean)
        Dim _et As SAPbouiCOM.OptionBtn

        Try
            _et = SBOforms.Item(pFormUID).Items.Item(pItemUID).Specific
            ' The Boolean overload sets Selected directly, without comparing against ValOn.
            _et.Selected = pVal
        Catch ex As Exception
            StatusBarSetText(ex.Message,
            SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
        End Try
    End Sub

    Public Shared Sub SetValDataSource(ByVal pFormUID As String, ByVal pBindAlias As String, ByVal pValue As Object, Optional ByVal pShowError As Boolean = True)
        Dim _rst As SAPquadaTec.Recordset
        Dim _sbobob As SAPquadaTec.SBObob

        Try
            ' The data type of the user data source chooses between a direct string assignment and
            ' money formatting.
            Select Case SBOforms.Item(pFormUID).DataSources.UserDataSources.Item(pBindAlias).DataType
                ' Date, text and integer types get the value as a string. Every other type is taken
                ' as a number and formatted with price precision first.
                Case SAPbouiCOM.BoDataType.dt_DATE, SAPbouiCOM.BoDataType.dt_LONG_TEXT, SAPbouiCOM.BoDataType.dt_SHORT_TEXT, SAPbouiCOM.BoDataType.dt_SHORT_NUMBER, SAPbouiCOM.BoDataType.dt_LONG_NUMBER, SAPbouiCOM.BoDataType.dt_MEMO
                    SBOforms.Item(pFormUID).DataSources.UserDataSources.Item(pBindAlias).ValueEx = CStr(pValue)
                Case Else
                    ' For other types, pValue goes through CDbl and Format_MoneyToString with
                    ' price precision, and the first field of the returned recordset is written
                    ' through ValueEx; a non-numeric pValue fails in CDbl and ends in the Catch.
                    _sbobob = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoBridge)
                    _rst = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                    _rst = _sbobob.Format_MoneyToString(CDbl(pValue), SAPquadaTec.BoMoneyPrecisionTypes.mpt_Price)
                    SBOforms.Item(pFormUID).DataSources.UserDataSources.Item(pBindAlias).ValueEx = _rst.Fields.Item(0).Value.ToString
                    If System.Runtime.InteropServices.Marshal.IsComObject(_sbobob) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(_sbobob)
                    If System.Runtime.InteropServices.Marshal.IsComObject(_rst) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(_rst)
            End Select
        Catch ex As Exception

            ' Fills the same LastError fields as GetValDataSource, with pValue included in the
            ' source text, for example "SBOTools.SetValDataSource(F1,UD_1,12.5)".
            LastErrorNum = -1
            LastErrorString = ex.Message
            LastErrorSource = String.Concat("SBOTools.SetValDataSource(", pFormUID, ",", pBindAlias, ",", pValue.ToString, ")")
            If pShowError Then
                StatusBarSetText(String.Concat(LastErrorSource, " : ", LastErrorString),
                SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            End If
        End Try
    End Sub


End Class
