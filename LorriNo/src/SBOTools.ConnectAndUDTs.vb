' Connects the add-in to the running SAP Business One client through the UI API and obtains a DI
' company. The DI company is either taken straight from the client or built separately and
' attached to the client session through a context cookie. The results go into the shared fields
' SBOapp, SBOforms, SBOcomp and IsB1HVersion, which the later methods read. Connect and
' ConnectOnlyUI report failure through LastErrorNum, LastErrorString and LastErrorSource and
' return False, while ConnectSboAlt throws. ConnectSboAlt opens a second DI connection whose SAP
' credentials are kept encrypted in a user table. The remaining functions query or change user
' tables, fields, valid values and keys through SBOcomp, so a DI connection must exist first.
Imports SAPquadaTec
Imports SAPbouiCOM
Imports ObsaTix
Imports ObsaTix.Objets
Imports System.Net
Imports System.Web
Imports System.Windows.Forms


Partial Public Class SBOTools

	''' <summary>
	''' Backing field for SBOcomp_Alt; only ConnectSboAlt assigns it.
	''' </summary>
	Private Shared _SBOcomp_Alt As SAPquadaTec.Company
	''' <summary>Société connectée par ConnectSboAlt ; Nothing tant qu'aucune connexion alternative n'a abouti.</summary>
	Public Shared ReadOnly Property SBOcomp_Alt As SAPquadaTec.Company
		Get
			Return _SBOcomp_Alt
		End Get
	End Property

	''' <summary>
	''' Forms collection of the UI application, set by both Connect paths and by ConnectOnlyUI.
	''' </summary>
	Public Shared SBOforms As SAPbouiCOM.Forms

	''' <summary>
	''' Filled by the failure paths of Connect and ConnectOnlyUI, and by ConnectSboAlt when its DI
	''' connect fails; read these after a False return.
	''' </summary>
	Public Shared LastErrorNum As Int32
	Public Shared LastErrorString As String
	Public Shared LastErrorSource As String

	''' <summary>
	''' The status bar is written only when SBOapp is set, so this also works before any connection;
	''' the MessageBox is constructed in every case.
	''' </summary>
	Public Shared Sub SetMessageBox(pMessage As String, pTitre As String)
		If SBOapp IsNot Nothing Then
			SBOapp.StatusBar.SetText(pMessage, CType(5, BoMessageTime), CType(1, BoStatusBarMessageType))
		End If
		Dim mb As New MessageBox(pMessage, pTitre)

	End Sub

	''' <summary>
	''' Returns True only once SBOapp, SBOforms and SBOcomp are all set; the connection string goes
	''' unchanged to SboGuiApi.Connect on both paths.
	''' </summary>
	Public Shared Function Connect(Optional pConnectionString As String = "0030002C0030002C00530041005000420044005F00440061007400650076002C0050004C006F006D0056004900490056",
								   Optional pForceSBO2005CompatibilityMode As Boolean = False,
								   Optional ByVal pDebugLog As Boolean = False) As Boolean
		Try
			' Compatibility path: a fresh Company asks for a cookie, the UI turns that cookie into
			' a connection context, and SetSboLoginContext hands the context back to the same
			' Company before Connect. The steps must run in this order on one Company object.
			If pForceSBO2005CompatibilityMode Then
				If pDebugLog Then AddEventLog("Connect : pForceSBO2005CompatibilityMode=True", EventLogEntryType.Information)

				Dim SBOint As New SAPbouiCOM.SboGuiApi()

				If pDebugLog Then AddEventLog("Connect : SboGuiApi.Connect", EventLogEntryType.Information)
				SBOint.Connect(pConnectionString)

				If pDebugLog Then AddEventLog("Connect : SboGuiApi.GetApplication", EventLogEntryType.Information)
				SBOapp = SBOint.GetApplication()

				'-- Construction de la connexion DI
				If pDebugLog Then AddEventLog("Connect : New Company", EventLogEntryType.Information)
				Dim cmp As New SAPquadaTec.Company()
				If pDebugLog Then AddEventLog("Connect : GetContextCookie", EventLogEntryType.Information)
				Dim cookie As String = cmp.GetContextCookie()
				If pDebugLog Then AddEventLog("Connect : GetConnectionContext", EventLogEntryType.Information)
				Dim connectionContext As String = SBOapp.Company.GetConnectionContext(cookie)
				' An existing SBOcomp is disconnected before the new login. It is replaced only if
				' the new Connect returns 0, so after a failure SBOcomp still points to the old,
				' now disconnected, object.
				If SBOcomp IsNot Nothing Then
					If SBOcomp.Connected Then
						If pDebugLog Then AddEventLog("Connect : Disconnect", EventLogEntryType.Information)
						SBOcomp.Disconnect()
					End If
				End If

				'-- Affectation de la connexion à la connexion DI
				If pDebugLog Then AddEventLog("Connect : SetSboLoginContext", EventLogEntryType.Information)
				Dim errCode As Int32 = cmp.SetSboLoginContext(connectionContext)
				' A nonzero SetSboLoginContext result returns False without touching the LastError
				' fields.
				If errCode <> 0 Then
					Return False
				Else
					' SBOforms is set before the DI Connect, so forms stay reachable even when
					' that connect fails.
					SBOforms = SBOapp.Forms

					If pDebugLog Then AddEventLog("Connect : Connect", EventLogEntryType.Information)
					errCode = cmp.Connect
					If errCode = 0 Then
						SBOcomp = cmp
						' IsB1HVersion is True only when the company runs on a HANA database
						' server.
						IsB1HVersion = (SBOcomp.DbServerType = SAPquadaTec.BoDataServerTypes.dst_HANADB)
						Return True
					Else
						LastErrorSource = "SBOTools.Connect"

						' GetLastError fills LastErrorNum and LastErrorString through its
						' arguments.
						cmp.GetLastError(LastErrorNum, LastErrorString)

						If LastErrorString = "Resource error" Then LastErrorString &= " (essayez de supprimer le répertoire %TEMP%\SM_OBS_DLL et relancez SAP Business One)"

						If pDebugLog Then AddEventLog("Connect : LastErrorString", EventLogEntryType.Error)
						Return False
					End If
				End If
			Else
				' Default path: the DI company comes directly from the client through
				' GetDICompany, with no cookie exchange and no disconnect of a previous SBOcomp.
				If pDebugLog Then AddEventLog("Connect : pForceSBO2005CompatibilityMode=False", EventLogEntryType.Information)
				Dim SBOint As New SAPbouiCOM.SboGuiApi()

				If pDebugLog Then AddEventLog("Connect : SboGuiApi.Connect(" & pConnectionString & ")", EventLogEntryType.Information)
				SBOint.Connect(pConnectionString)

				If pDebugLog Then AddEventLog("Connect : SboGuiApi.GetApplication()", EventLogEntryType.Information)
				SBOapp = SBOint.GetApplication()

				SBOforms = SBOapp.Forms

				If pDebugLog Then AddEventLog("Connect : SboGuiApi.GetDICompany", EventLogEntryType.Information)
				SBOcomp = SBOapp.Company.GetDICompany()
				IsB1HVersion = (SBOcomp.DbServerType = SAPquadaTec.BoDataServerTypes.dst_HANADB)

				Return True
			End If
		Catch ex As Exception
			' Inside Catch the VB Err object mirrors the caught exception, which supplies the
			' number, description and source stored here.
			LastErrorNum = Err.Number
			LastErrorString = Err.Description
			If LastErrorString = "Resource error" Then LastErrorString &= " (essayez de supprimer le répertoire %TEMP%\SM_OBS_DLL et relancez SAP Business One)"
			LastErrorSource = Err.Source

			If pDebugLog Then AddEventLog("Connect : " & LastErrorString, EventLogEntryType.Error)
			Return False
		End Try

	End Function

	''' <summary>
	''' UI-only session: SBOcomp is set to Nothing, so every method below that dereferences SBOcomp
	''' raises NullReferenceException until Connect succeeds.
	''' </summary>
	Public Shared Function ConnectOnlyUI(Optional pConnectionString As String = "0030002C0030002C00530041005000420044005F00440061007400650076002C0050004C006F006D0056004900490056") As Boolean
		Try
			Dim SBOint As New SAPbouiCOM.SboGuiApi()

			SBOint.Connect(pConnectionString)

			SBOapp = SBOint.GetApplication()
			SBOforms = SBOapp.Forms
			SBOcomp = Nothing

			Return True
		Catch ex As Exception
			LastErrorNum = Err.Number
			LastErrorString = Err.Description
			LastErrorSource = Err.Source

			Return False
		End Try

	End Function

	''' <summary>
	''' Needs a connected SBOcomp. The stored row is keyed by pAppName, or by the product name when
	''' pAppName is empty. The method recurses after saving new credentials and again after a failed
	''' login. The cycle ends only when a login succeeds or the user cancels the dialog, which
	''' throws.
	''' </summary>
	Public Shared Sub ConnectSboAlt(Optional pAppName As String = "")
		CheckSQLInfo()
		' Ensures the credentials table exists; on failure the DI last error description is
		' included in the thrown message.
		If InitIXVINOR_SBOTALTCNXPRM() = False Then
			Throw New Exception("Echec de la création de la table IXVINOR_SBOTALTCNXPRM : " & SBOcomp.GetLastErrorDescription)
		End If
		Dim rs As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)
		Dim pkey = pAppName
		If pkey = "" Then pkey = My.Application.Info.ProductName

		' The same pkey always yields the same key k, so a stored password decrypts only under the
		' name it was saved with.
		Dim k = MD5(pkey & "K¨.")

		rs.DoQuery("Select * from ""@IXVINOR_SBOTALTCNXPRM"" where ""Code""='" & StrClean(pkey) & "'")
		If rs.EoF Then

			Dim ar As New AskSqlCon
			' The title shows pAppName as given, so it reads empty after the prefix when the
			' product name was used as the key.
			ar.Text = "Connexion alternative pour " & pAppName
			ar.LabLog.Text = "Code utilisateur SAP"
			ar.LabPass.Text = "Mots de passe"
			If ar.ShowDialog = DialogResult.OK Then
				' The delete before the insert keeps a single row per Code.
				rs.DoQuery("DELETE FROM ""@IXVINOR_SBOTALTCNXPRM"" where ""Code""='" & StrClean(pkey) & "'")
				rs.DoQuery("INSERT INTO ""@IXVINOR_SBOTALTCNXPRM"" (""Code"", ""Name"", ""U_UserSAP"", ""U_PassSAP"") VALUES ('" & StrClean(pkey) & "','" & StrClean(pkey) & "','" & StrClean(ar.tSQLLogin.Text) & "','" & StrClean(StrCrypt(ar.tSqlPass.Text, k)) & "')")
				ConnectSboAlt(pAppName)
			Else
				Throw New Exception("Connexion alternative non définie")
			End If

		Else
			' The new Company copies the server, DB type, trust mode, license server, language and
			' company DB from SBOcomp. Only the SAP user and password come from the stored row.
			Dim cmp As New SAPquadaTec.Company

			If cmp.Connected Then cmp.Disconnect()

			cmp.DbServerType = SBOcomp.DbServerType
			cmp.Server = SBOcomp.Server
			cmp.UseTrusted = SBOcomp.UseTrusted
			cmp.LicenseServer = SBOcomp.LicenseServer
			cmp.language = SBOcomp.language
			cmp.CompanyDB = SBOcomp.CompanyDB
			' Database credentials are copied only for non-trusted connections.
			If Not cmp.UseTrusted Then
				cmp.DbUserName = SQLLogin
				cmp.DbPassword = SQLPassword
			End If
			cmp.UserName = rs.Fields.Item("U_UserSAP").Value.ToString
			cmp.Password = StrDecrypt(rs.Fields.Item("U_PassSAP").Value.ToString, k)

			' On failure the stored row is deleted and the method recurses. With no row, the user
			' is prompted for credentials again.
			If cmp.Connect() = 0 Then
				_SBOcomp_Alt = cmp
			Else
				_SBOcomp_Alt = Nothing
				cmp.GetLastError(LastErrorNum, LastErrorString)

				If LastErrorString = "Resource error" Then LastErrorString &= " (essayez de supprimer le répertoire %TEMP%\SM_OBS_DLL et relancez SAP Business One)"

				MsgBox("Une erreur est survenue à l'établissement de la connexion : " & LastErrorString)
				rs.DoQuery("DELETE FROM ""@IXVINOR_SBOTALTCNXPRM"" where ""Code""='" & StrClean(pkey) & "'")
				ConnectSboAlt(pAppName)
			End If
		End If
	End Sub

	''' <summary>
	''' Case-insensitive linear scan of the DI user tables. The loop stops on a match or at the last
	''' index, and the final comparison decides. Example with 3 tables and no match: i stops at 2,
	''' item 2 is compared, and the result is False. An empty collection returns False.
	''' </summary>
	Public Shared Function UDTExists(pNomTable As String) As Boolean
		Dim i As Integer
		Dim tablenum = SBOcomp.UserTables.Count

		If tablenum > 0 Then
			i = 0
			While i < tablenum - 1 And Not (SBOcomp.UserTables.Item(i).TableName.ToUpper = pNomTable.ToUpper)
				i += 1
			End While

			Return SBOcomp.UserTables.Item(i).TableName.ToUpper = pNomTable.ToUpper
		Else
			Return False
		End If

	End Function

	''' <summary>
	''' Late-bound overload for any DI object exposing UserFields.Fields. The name is upper-cased
	''' and given a U_ prefix, so "MyField" is compared as "U_MYFIELD". The scan works like
	''' UDTExists.
	''' </summary>
	Public Shared Function UDFExists(pSBO_Objet As Object, pNomUDF As String) As Boolean
		Dim i As Integer = 0
		Dim s = pNomUDF.ToUpper
		If Not s.StartsWith("U_") Then s = "U_" & s
		Dim udfnum As Integer = pSBO_Objet.UserFields.Fields.Count
		If udfnum > 0 Then
			i = 0
			While i < udfnum - 1 And Not (pSBO_Objet.UserFields.Fields.Item(i).Name.ToString.ToUpper = s)
				i += 1
			End While

			Return pSBO_Objet.UserFields.Fields.Item(i).Name.ToString.ToUpper = s
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Checks the CUFD metadata table directly. AliasID holds the name without U_, so "U_Foo" is
	''' looked up as "FOO".
	''' </summary>
	Public Shared Function UDFExists(pTable As String, pNomUDF As String) As Boolean

		Dim sTbl = pTable.ToUpper()
		' Lookups in CUFD need the "@" prefix for user tables. Here names starting with IXVINOR or
		' OPT1 get it.
		If sTbl.StartsWith("IXVINOR") OrElse sTbl.StartsWith("OPT1") Then sTbl = "@" & sTbl
		Dim sUDF = pNomUDF.ToUpper().Trim()
		If sUDF.StartsWith("U_") Then sUDF = sUDF.Substring(2)
		Dim RS As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)
		RS.DoQuery("SELECT 1 FROM ""CUFD"" WHERE UPPER(""TableID"") =UPPER('" & StrClean(sTbl) & "') AND UPPER(""AliasID"") =UPPER('" & StrClean(sUDF) & "')")
		Dim rc As Boolean = Not RS.EoF
		' The recordset is released right after use, and the same release follows in every method
		' below that creates a DI object.
		If Runtime.InteropServices.Marshal.IsComObject(RS) Then Runtime.InteropServices.Marshal.ReleaseComObject(RS)
		Return rc
	End Function

	''' <summary>
	''' The ADO connection and company DB name are cached in Static locals and refreshed when
	''' SBOcomp.CompanyDB changes. Each check passes the cached DB name to the matching ADO helper.
	''' An unmatched pType falls through and returns the default False.
	''' </summary>
	Public Shared Function SQL_ObjectExist(pName As String, pType As Sql_Object_Type) As Boolean
		Static sAdoCnx As ADODB.Connection = Nothing
		Static sCompanyDB As String = ""

		If sCompanyDB = "" OrElse sCompanyDB <> SBOcomp.CompanyDB Then
			sAdoCnx = GetADOcnx()
			sCompanyDB = SBOcomp.CompanyDB

		End If
		Select Case pType
		Case Sql_Object_Type.Vue
			Return ADO.ViewExists(sCompanyDB, pName)
		Case Sql_Object_Type.Fonction
			Return ADO.FunctionExists(sCompanyDB, pName)
		Case Sql_Object_Type.Procedure
			Return ADO.ProcExists(sCompanyDB, pName)
		Case Sql_Object_Type.Table
			Return ADO.TableExists(sCompanyDB, pName)
		Case Sql_Object_Type.TableType
			Return ADO.TableTypeExists(sCompanyDB, pName)
		End Select
	End Function

	''' <summary>
	''' Joins CUFD to UFD1 on TableID and FieldID. The value is compared case-insensitively, so
	''' "abc" matches a stored "ABC".
	''' </summary>
	Public Shared Function ValidValueExists(pTable As String, pNomUDF As String, pValue As String) As Boolean
		Dim sTbl = pTable.ToUpper()
		' As in UDFExists, IXVINOR and OPT1 tables get the "@" prefix.
		If sTbl.StartsWith("IXVINOR") OrElse sTbl.StartsWith("OPT1") Then sTbl = "@" & sTbl
		Dim sUDF = pNomUDF.ToUpper().Trim()
		If sUDF.StartsWith("U_") Then sUDF = sUDF.Substring(2)
		Dim RS As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)
		RS.DoQuery("SELECT 1 FROM ""CUFD"" INNER JOIN ""UFD1"" ON ""UFD1"".""TableID""=""CUFD"".""TableID"" AND ""UFD1"".""FieldID""=""CUFD"".""FieldID"" WHERE UPPER(""CUFD"".""TableID"")=UPPER('" & StrClean(sTbl) & "') AND UPPER(""CUFD"".""AliasID"")=UPPER('" & StrClean(sUDF) & "')AND UPPER(""UFD1"".""FldValue"")=UPPER('" & StrClean(pValue) & "')")
		Dim rc As Boolean = Not RS.EoF
		If Runtime.InteropServices.Marshal.IsComObject(RS) Then Runtime.InteropServices.Marshal.ReleaseComObject(RS)
		Return rc
	End Function

	Public Shared Function IndexExists(pTable As String, pIndexName As String) As Boolean
		Dim r As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)
		r.DoQuery("select * from ""OUKD""  where UPPER(""TableName"") = UPPER('" & StrClean(pTable) & "') and UPPER(""KeyName"") =UPPER('" & StrClean(pIndexName) & "')")
		If r.EoF Then r.DoQuery("select * from ""OUKD""  where UPPER(""TableName"") = UPPER('@" & StrClean(pTable) & "') and UPPER(""KeyName"") =UPPER('" & StrClean(pIndexName) & "')")
		Dim c = Not r.EoF
		If Runtime.InteropServices.Marshal.IsComObject(r) Then Runtime.InteropServices.Marshal.ReleaseComObject(r)
		Return c
	End Function

	''' <summary>
	''' pUserFields is a comma-separated column list. An element is appended after each column
	''' except the last, so "A, B, C" produces three elements A, B, C. When there is no comma, or
	''' the first comma is at position 0, the whole string is one alias. The result is the DI Add
	''' return code.
	''' </summary>
	Public Shared Function CreateIndex(pTable As String, pIndexName As String, pUserFields As String, Optional pUnique As Boolean = False) As Integer
		Dim c As SAPquadaTec.UserKeysMD = SBOcomp.GetBusinessObject(BoObjectTypes.oUserKeys)
		c.TableName = pTable.ToUpper
		c.KeyName = pIndexName
		If pUserFields.IndexOf(",") < 1 Then
			c.Elements.ColumnAlias = pUserFields
		Else

			Dim userfields() As String = pUserFields.Split(",")

			For l = 0 To userfields.Length - 2
				c.Elements.ColumnAlias = userfields(l).Trim
				c.Elements.Add()
			Next
			c.Elements.ColumnAlias = userfields(userfields.Length - 1).Trim
		End If
		If pUnique Then c.Unique = BoYesNoEnum.tYES Else c.Unique = BoYesNoEnum.tNO
		CreateIndex = c.Add()
		If Runtime.InteropServices.Marshal.IsComObject(c) Then Runtime.InteropServices.Marshal.ReleaseComObject(c)
	End Function

	''' <summary>
	''' Returns 0 both on success and when no table with that key exists.
	''' </summary>
	Public Shared Function RenameUDT(pTable As String, pNewDesc As String) As Integer
		RenameUDT = 0
		Dim c As SAPquadaTec.UserTablesMD = SBOcomp.GetBusinessObject(BoObjectTypes.oUserTables)

		If c.GetByKey(pTable) Then
			c.TableDescription = pNewDesc
			RenameUDT = c.Update()
		End If

		If Runtime.InteropServices.Marshal.IsComObject(c) Then Runtime.InteropServices.Marshal.ReleaseComObject(c)

	End Function

	''' <summary>
	''' As in RenameUDT, a table that is not found also yields 0.
	''' </summary>
	Public Shared Function RemoveUDT(pTable As String) As Integer
		RemoveUDT = 0
		Dim c As SAPquadaTec.UserTablesMD = SBOcomp.GetBusinessObject(BoObjectTypes.oUserTables)

		If c.GetByKey(pTable) Then RemoveUDT = c.Remove()

		If Runtime.InteropServices.Marshal.IsComObject(c) Then Runtime.InteropServices.Marshal.ReleaseComObject(c)

	End Function

	''' <summary>
	''' The field is keyed by table name and the numeric field ID that GetFieldID resolves from the
	''' alias. The same prefix rule as UDFExists applies.
	''' </summary>
	Public Shared Function RenameUDF(pTable As String, pNomUDF As String, pNewDesc As String) As Integer
		RenameUDF = 0
		Dim c As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(BoObjectTypes.oUserFields)
		Dim sTable = pTable.ToUpper
		If sTable.StartsWith("IXVINOR") OrElse sTable.StartsWith("OPT1") Then sTable = "@" & sTable
		If c.GetByKey(sTable, GetFieldID(sTable, pNomUDF)) Then
			c.Description = pNewDesc
			RenameUDF = c.Update()
		End If

		If Runtime.InteropServices.Marshal.IsComObject(c) Then Runtime.InteropServices.Marshal.ReleaseComObject(c)
	End Function

	Public Shared Function RemoveUDF(pTable As String, pNomUDF As String) As Integer
		RemoveUDF = 0
		Dim c As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(BoObjectTypes.oUserFields)
		Dim sTable = pTable.ToUpper
		If sTable.StartsWith("IXVINOR") OrElse sTable.StartsWith("OPT1") Then sTable = "@" & sTable
		If c.GetByKey(sTable, GetFieldID(sTable, pNomUDF)) Then
			RemoveUDF = c.Remove()
		End If

		If Runtime.InteropServices.Marshal.IsComObject(c) Then Runtime.InteropServices.Marshal.ReleaseComObject(c)
	End Function

	''' <summary>
	''' Changes EditSize through the same lookup as RenameUDF, returning the DI Update code, or 0
	''' when the field is not found.
	''' </summary>
	Public Shared Function ResizeUDF(pTable As String, pNomUDF As String, pNewsize As Integer) As Integer
		ResizeUDF = 0
		Dim c As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(BoObjectTypes.oUserFields)
		Dim sTable = pTable.ToUpper
		If sTable.StartsWith("IXVINOR") OrElse sTable.StartsWith("OPT1") Then sTable = "@" & sTable
		If c.GetByKey(sTable, GetFieldID(sTable, pNomUDF)) Then
			c.EditSize = pNewsize
			ResizeUDF = c.Update()
		End If

		If Runtime.InteropServices.Marshal.IsComObject(c) Then Runtime.InteropServices.Marshal.ReleaseComObject(c)
	End Function

	''' <summary>
	''' Returns Nothing when OUTB has no row for the table, and otherwise the Descr column.
	''' </summary>
	Public Shared Function GetUDTDescription(pTable As String) As String
		Dim r As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)
		r.DoQuery("Select ""Descr"" from ""OUTB"" where UPPER(""TableName"")=UPPER('" & StrClean(pTable) & "')")
		If r.EoF Then
			GetUDTDescription = Nothing
		Else
			GetUDTDescription = r.Fields.Item(0).Value
		End If
		If Runtime.InteropServices.Marshal.IsComObject(r) Then Runtime.InteropServices.Marshal.ReleaseComObject(r)
	End Function

End Class
