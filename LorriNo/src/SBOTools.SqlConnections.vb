Imports ObsaTix
Imports ObsaTix.Objets
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Xml
Imports LorriNo.VersionFilesLib
Imports SAPquadaTec

Partial Public Class SBOTools

	'' clé pour crypter les données dans les tables SBO
	Private Const _K As String = "<encryption-key>"

	Public Shared SQLSaveMode As enSQLSaveMode

	Public Shared Function LoadExtension(ByVal pExtName As String, ByVal pInstanceName As String, Optional ByVal pAppName As String = Nothing, Optional ByVal pDefaultDirectory As String = Nothing) As clsExtensionBase

		' The folder tree for extensions is built under the user's roaming application data
		' folder, so each Windows user gets their own copy of the extension files.
		Dim lLocalAppPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
		Dim lAD As AppDomain
		Dim lADS As AppDomainSetup
		' When no application name is given, the product name is used. It becomes one level of the
		' local path, so two host applications that load the same extension keep separate local
		' copies.
		Dim lAppName As String = IIf(pAppName Is Nothing, My.Application.Info.ProductName, pAppName)

		Dim lFiles As Collection
		Dim v As XmlDocument
		Dim lPathLocalShared As String
		Dim lPathLocalSharedThisExt As String
		Dim lLocalPathSharedDLLs, lLocalPath, ca, cb As String
		Dim nodeDll As XmlNode
		Dim ext As clsExtensionBase
		Dim lDefaultDirectory As String = pDefaultDirectory
		If lDefaultDirectory Is Nothing Then lDefaultDirectory = My.Application.Info.DirectoryPath

		'------------------------------------------------------------
		' Construction base des rep. qui vont acceuillir les DLLs
		'------------------------------------------------------------
		lLocalPathSharedDLLs = lLocalAppPath + "\ZalteRen"
		' The "\x64" segment is appended every time, so every path built below sits under the x64
		' folder.
		lLocalPathSharedDLLs += "\x64"

		lPathLocalShared = lLocalPathSharedDLLs + "\Shared"
		' The shared folder is keyed only by extension name, while lLocalPath below is keyed by
		' application and extension. For example, app "Host" with extension "Foo" gives
		' ...\x64\Shared\Foo and ...\x64\Host\Foo.
		lPathLocalSharedThisExt = lPathLocalShared & "\" & CleanNomChamp(pExtName)
		lLocalPath = lLocalPathSharedDLLs & "\" & CleanNomChamp(lAppName) & "\" & CleanNomChamp(pExtName)

		'-----------------------------------------------
		' Vérification existence des répertoires du PC
		'-----------------------------------------------
		If IO.Directory.Exists(lLocalPathSharedDLLs) = False Then

			' Each level is created separately. CreateDirectory would also create missing parents,
			' so the Exists checks only skip work that is already done.
			IO.Directory.CreateDirectory(lLocalPathSharedDLLs)

		End If

		If IO.Directory.Exists(lPathLocalShared) = False Then

			IO.Directory.CreateDirectory(lPathLocalShared)

		End If

		If IO.Directory.Exists(lPathLocalSharedThisExt) = False Then

			IO.Directory.CreateDirectory(lPathLocalSharedThisExt)

		End If

		If IO.Directory.Exists(lLocalPath) = False Then

			IO.Directory.CreateDirectory(lLocalPath)

		End If

		'-------------------------------------------------------------
		'  Mettre à jour le Poste d'après information déclarées
		'  dans le premier fichier
		'-------------------------------------------------------------
		lFiles = New Collection
		' The descriptor "<pExtName>.ver.xml" must exist in the default directory and hold an
		' Extension/Version node and an Extension/FilesDependencies node. Load throws if the file
		' is missing, and InnerText/ChildNodes throw NullReferenceException if either node is
		' absent.
		v = New XmlDocument
		v.Load(lDefaultDirectory & "\" & pExtName & ".ver.xml")
		Dim lVersion As String = v.SelectSingleNode("//Extension/Version").InnerText
		For Each nodeDll In v.SelectSingleNode("//Extension/FilesDependencies").ChildNodes
			' The Collection is keyed by the entry's own text. The Contains check stops Add from
			' throwing on a dependency listed twice.
			If lFiles.Contains(nodeDll.InnerText) = False Then lFiles.Add(nodeDll.InnerText, nodeDll.InnerText)
		Next
		' The pattern matches every file whose name starts with the extension name. For "Foo" it
		' matches Foo.dll and FooBar.dll, and Foo.ver.xml, which is filtered out below because it
		' is passed on separately.
		For Each ca In IO.Directory.GetFiles(lDefaultDirectory, pExtName & "*.*")
			cb = ca.Substring(ca.LastIndexOf("\") + 1)
			If cb.EndsWith(".ver.xml") = False Then
				' Files found here are keyed by their full path, while XML dependencies are keyed
				' by their raw text, so the same file named both ways can appear twice.
				If lFiles.Contains(ca) = False Then lFiles.Add(ca, ca)
			End If
		Next
		' The shared extension folder is updated first with the collected file list and version.
		' The local folder update then receives that shared folder as its first argument.
		UpdateSharedDirectory(lPathLocalSharedThisExt, lFiles, lVersion, Nothing, pExtName & ".ver.xml", True)
		UpdateLocalDirectory(lPathLocalSharedThisExt, lLocalPath, Nothing)


		'--------------------
		' Lancement du soft
		'--------------------
		ext = Nothing

		' The extension runs in its own AppDomain whose ApplicationBase is the local copy folder,
		' so its assemblies load from lLocalPath and not from the host directory.
		lADS = New AppDomainSetup
		lADS.ApplicationBase = lLocalPath
		lAD = AppDomain.CreateDomain(pExtName, AppDomain.CurrentDomain.Evidence, lADS)
		' The type name is "<pExtName>.<pInstanceName>", for example "Foo.Main" from Foo.dll. The
		' unwrapped object must be castable to clsExtensionBase or CType throws.
		ext = CType(lAD.CreateInstanceFromAndUnwrap(lLocalPath & "\" & pExtName & ".dll", pExtName & "." & pInstanceName), clsExtensionBase)

		' AppName and DefaultDirectory are assigned before init, so init can already read them.
		ext.AppName = lAppName
		ext.DefaultDirectory = lDefaultDirectory

		ext.init(SBOapp, SBOcomp)

		Return ext

	End Function

	''' <summary>
	''' Returns True only when the current user's row exists in OUSR and its SUPERUSER value is "Y".
	''' A missing row, any other value or any exception gives False.
	''' </summary>
	Public Shared Function IsSuperUser() As Boolean
		Try
			Dim lRSet As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
			lRSet.DoQuery("SELECT ""SUPERUSER""  from ""OUSR"" where ""USER_CODE""='" & StrClean(SBOcomp.UserName, False) & "'")
			IsSuperUser = If(lRSet.EoF = True OrElse lRSet.Fields.Item(0).Value.ToString <> "Y", False, True)
			' The recordset COM object is released only on the success path. An exception skips
			' the release and returns False from the Catch.
			If Marshal.IsComObject(lRSet) Then Marshal.ReleaseComObject(lRSet)
		Catch ex As Exception
			IsSuperUser = False
		End Try

	End Function

	Public Shared Sub ShowMenus()
		' Each top-level menu is walked inside its own Try, so a menu that fails to resolve does
		' not stop the others.
		For i As Integer = 0 To SBOapp.Menus.Count - 1
			Try
				ShowMenuItem(SBOapp.Menus.Item(i).UID)
			Catch ex As Exception
			End Try
		Next
	End Sub

	''' <summary>
	''' x gains two spaces on each recursion level and loses them on exit, so its length tracks the
	''' current menu depth.
	''' </summary>
	Private Shared x As String
	Public Shared Sub ShowMenuItem(ByVal pUID As String)
		x &= "  "
		Try
			' Sub-menus are walked depth first. An exception at any level is swallowed, and the
			' indent is still trimmed afterwards.
			If SBOapp.Menus.Item(pUID).SubMenus IsNot Nothing Then
				For i As Integer = 0 To SBOapp.Menus.Item(pUID).SubMenus.Count - 1
					ShowMenuItem(SBOapp.Menus.Item(pUID).SubMenus.Item(i).UID)
				Next
			End If
		Catch ex As Exception
		End Try
		x = x.Substring(0, x.Length - "  ".Length)
	End Sub

	''' <summary>
	''' Opens a connection through GetADOcnx, which may retry and prompt. A failure is only reported
	''' in a message box and is not rethrown.
	''' </summary>
	Public Shared Sub CheckSQLInfo()
		Try
			GetADOcnx()
		Catch ex As Exception
			MsgBox("Attention, informations de connexions SQL ne sont pas valides : " & ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
		End Try

	End Sub

	''' <summary>
	''' The storage location depends on SQLSaveMode. Each read queries that store again; no value is
	''' cached.
	''' </summary>
	Public Shared Property SQLLogin As String
		Get
			Dim xTCBD As String
			Select Case SQLSaveMode
				Case enSQLSaveMode.Global_Registre
					xTCBD = GlobalGetSetting(My.Application.Info.ProductName, "AuthSQL", "User", "", Nothing)
				Case enSQLSaveMode.Local_Registre
					xTCBD = LocalGetSetting(My.Application.Info.ProductName, "AuthSQL", "User", "")
				Case enSQLSaveMode.Database

					xTCBD = GetSelect("SELECT ""U_SQLLogin"" FROM ""@IXVINOR_SBOTSQL""")

				Case Else

					' In Auto mode the table is read only when SBOcomp is connected. If it is not,
					' xTCBD stays Nothing, which VB's = "" treats as empty, so the registry
					' fallbacks below still run.
					If SBOcomp IsNot Nothing AndAlso SBOcomp.Connected Then
						If InitIXVINOR_SBOTSQL() = False Then
							' In Auto mode a failure to create the table throws here, whereas the
							' password getter only shows a message box.
							Throw New Exception("Echec de la création de la table IXVINOR_SBOTSQL : " & SBOcomp.GetLastErrorDescription)
						End If
						xTCBD = GetSelect("SELECT ""U_SQLLogin"" FROM ""@IXVINOR_SBOTSQL""")
					End If

					' Just for compatibility with older versions
					If xTCBD = "" Then xTCBD = LocalGetSetting(My.Application.Info.ProductName, "AuthSQL", "User", "")
					If xTCBD = "" Then xTCBD = GlobalGetSetting(My.Application.Info.ProductName, "AuthSQL", "User", "", Nothing)
			End Select

			Return xTCBD
		End Get
		Set(ByVal value As String)
			Select Case SQLSaveMode
				Case enSQLSaveMode.Global_Registre
					GlobalSaveSetting(My.Application.Info.ProductName, "AuthSQL", "User", value, Nothing)
				Case enSQLSaveMode.Local_Registre
					LocalSaveSetting(My.Application.Info.ProductName, "AuthSQL", "User", value)
				' Database and Auto modes both write to the table when connected. Without a
				' connection either mode falls back to the global registry.
				Case enSQLSaveMode.Database, enSQLSaveMode.Auto
					If SBOcomp IsNot Nothing AndAlso SBOcomp.Connected Then
						If InitIXVINOR_SBOTSQL() = False Then
							MsgBox("Echec de la création de la table IXVINOR_SBOTSQL : " & SBOcomp.GetLastErrorDescription, MsgBoxStyle.Exclamation)
						End If
						' The table is expected to hold a single row. A first save inserts row
						' Code '1', and later saves UPDATE every row without a filter.
						If GetSelect("SELECT COUNT(*) FROM ""@IXVINOR_SBOTSQL""") < 1 Then
							SQLExec("INSERT INTO ""@IXVINOR_SBOTSQL"" (""Code"", ""Name"", ""U_SQLLogin"") VALUES ('1','1','" & StrClean(value, False) & "')")
						Else
							SQLExec("UPDATE ""@IXVINOR_SBOTSQL"" SET ""U_SQLLogin""='" & StrClean(value, False) & "'")
						End If
					Else
						GlobalSaveSetting(My.Application.Info.ProductName, "AuthSQL", "User", value, Nothing)
					End If
			End Select

		End Set
	End Property

	''' <summary>
	''' Two keys are used: registry values are encrypted with a key derived from the product name,
	''' and table values with a key derived from _K. The getter picks the key that matches where the
	''' value was found.
	''' </summary>
	Public Shared Property SQLPassword As String
		Get
			Dim xKey As Object = MD5(My.Application.Info.ProductName & "K¨.", False)
			Dim xVal As String
			Dim xTCBD As String
			Select Case SQLSaveMode
				Case enSQLSaveMode.Global_Registre
					xTCBD = GlobalGetSetting(My.Application.Info.ProductName, "AuthSQL", "Password", "", Nothing)
				Case enSQLSaveMode.Local_Registre
					xTCBD = LocalGetSetting(My.Application.Info.ProductName, "AuthSQL", "Password", "")
				Case enSQLSaveMode.Database
					xTCBD = GetSelect("SELECT ""U_SQLPass"" FROM ""@IXVINOR_SBOTSQL""")
					xKey = MD5(_K, False)
				Case Else
					If SBOcomp IsNot Nothing AndAlso SBOcomp.Connected Then
						If InitIXVINOR_SBOTSQL() = False Then
							MsgBox("Echec de la création de la table IXVINOR_SBOTSQL : " & SBOcomp.GetLastErrorDescription, MsgBoxStyle.Exclamation)
						End If
						xTCBD = GetSelect("SELECT ""U_SQLPass"" FROM ""@IXVINOR_SBOTSQL""")
						' The key is switched only when the table returned a value. An empty table
						' result leaves the product-name key in place for the registry fallbacks
						' below.
						If xTCBD <> "" Then xKey = MD5(_K, False)
					End If

					' Just for compatibility with older versions
					If xTCBD = "" Then xTCBD = LocalGetSetting(My.Application.Info.ProductName, "AuthSQL", "Password", "")
					If xTCBD = "" Then xTCBD = GlobalGetSetting(My.Application.Info.ProductName, "AuthSQL", "Password", "", Nothing)
			End Select

			' A value that fails to decrypt, such as one written under the other key, yields an
			' empty password instead of an exception.
			Try
				xVal = StrDecrypt(xTCBD, xKey, False)
			Catch ex As Exception
				xVal = ""
			End Try

			Return xVal
		End Get
		Set(ByVal pVal As String)
			Dim xKey As Object = MD5(My.Application.Info.ProductName & "K¨.", False)

			Select Case SQLSaveMode
				Case enSQLSaveMode.Global_Registre
					GlobalSaveSetting(My.Application.Info.ProductName, "AuthSQL", "Password", StrCrypt(pVal, xKey), Nothing)
				Case enSQLSaveMode.Local_Registre
					LocalSaveSetting(My.Application.Info.ProductName, "AuthSQL", "Password", StrCrypt(pVal, xKey))
				Case enSQLSaveMode.Database, enSQLSaveMode.Auto
					If SBOcomp IsNot Nothing AndAlso SBOcomp.Connected Then
						If InitIXVINOR_SBOTSQL() = False Then
							MsgBox("Echec de la création de la table IXVINOR_SBOTSQL : " & SBOcomp.GetLastErrorDescription, MsgBoxStyle.Exclamation)
						End If
						If GetSelect("SELECT COUNT(*) FROM ""@IXVINOR_SBOTSQL""") < 1 Then
							' The password is encrypted first, and the result of StrClean on that
							' ciphertext is what gets embedded in the statement.
							SQLExec("INSERT INTO ""@IXVINOR_SBOTSQL"" (""Code"", ""Name"", ""U_SQLPass"") VALUES ('1','1','" & StrClean(StrCrypt(pVal, MD5(_K, False)), False) & "')")
						Else
							SQLExec("UPDATE ""@IXVINOR_SBOTSQL"" SET ""U_SQLPass""='" & StrClean(StrCrypt(pVal, MD5(_K, False)), False) & "'")
						End If
					Else
						GlobalSaveSetting(My.Application.Info.ProductName, "AuthSQL", "Password", StrCrypt(pVal, xKey), Nothing)
					End If
			End Select

		End Set
	End Property

	''' <summary>
	''' Without trusted authentication, the credential dialog opens when no login is stored or when
	''' pForceAsk is set. Its OK result is saved through SQLLogin/SQLPassword, so the values persist
	''' according to SQLSaveMode, while Cancel keeps the stored values.
	''' </summary>
	Public Shared Function GetConnectionString(Optional ByVal pForceAsk As Boolean = False, Optional ByVal pWithProviderInfo As Boolean = True) As String
		' We should better check
		' HowTo : http://support.microsoft.com/kb/237677

		'Server=myServerAddress;Database=myDataBase;User Id=myUsername;Password=myPassword;

		If SBOcomp.UseTrusted = False Then
			If SQLLogin = "" OrElse pForceAsk Then
				Dim cAsk As AskSqlCon = New AskSqlCon
				cAsk.Login = SBOcomp.DbUserName
				If cAsk.ShowDialog = Windows.Forms.DialogResult.OK Then
					SQLLogin = cAsk.Login
					SQLPassword = cAsk.Pass
				End If
			End If
		End If

		' With provider info the string is built by ADOTools for ADO. Without it, ADONETTools
		' builds a SqlConnection string with the server type fixed at MSSQL2012, whatever
		' DbServerType says.
		If pWithProviderInfo Then
			If SBOcomp.UseTrusted = False Then
				Return ADOTools.GetConnectionStringFromParameters(SBOcomp.Server, SBOcomp.DbServerType, SQLLogin, SQLPassword, SBOcomp.UseTrusted, SBOcomp.CompanyDB)
			End If
			Return ADOTools.GetConnectionStringFromParameters(SBOcomp.Server, SBOcomp.DbServerType, "", "", True, SBOcomp.CompanyDB)
		Else
			If SBOcomp.UseTrusted = False Then
				Return ADONETTools.GetConnectionStringFromParameters(GetType(SqlConnection), SBOcomp.Server, SQLLogin, SQLPassword, SBOcomp.UseTrusted, SBOcomp.CompanyDB, ADONETTools.en_DataServerTypes.MSSQL2012)
			End If
			Return ADONETTools.GetConnectionStringFromParameters(GetType(SqlConnection), SBOcomp.Server, "", "", SBOcomp.UseTrusted, SBOcomp.CompanyDB, ADONETTools.en_DataServerTypes.MSSQL2012)
		End If
	End Function

	''' <summary>
	''' Builds the same ADO string as GetConnectionString with provider info, using the same login
	''' prompt rule.
	''' </summary>
	Public Shared Function GetConnectionStringOLEDB(Optional ByVal pForceAsk As Boolean = False) As String
		' We should better check
		' HowTo : http://support.microsoft.com/kb/237677

		'Server=myServerAddress;Database=myDataBase;User Id=myUsername;Password=myPassword;

		If SBOcomp.UseTrusted = False Then
			If SQLLogin = "" OrElse pForceAsk Then
				Dim cAsk As AskSqlCon = New AskSqlCon
				cAsk.Login = SBOcomp.DbUserName
				If cAsk.ShowDialog = Windows.Forms.DialogResult.OK Then
					SQLLogin = cAsk.Login
					SQLPassword = cAsk.Pass
				End If
			End If
		End If

		If SBOcomp.UseTrusted = False Then
			Return ADOTools.GetConnectionStringFromParameters(SBOcomp.Server, SBOcomp.DbServerType, SQLLogin, SQLPassword, SBOcomp.UseTrusted, SBOcomp.CompanyDB)
		End If
		Return ADOTools.GetConnectionStringFromParameters(SBOcomp.Server, SBOcomp.DbServerType, "", "", SBOcomp.UseTrusted, SBOcomp.CompanyDB)

	End Function

	''' <summary>
	''' Builds an ODBC string through ADONETTools, with the server type fixed at MSSQL2012.
	''' </summary>
	Public Shared Function GetConnectionStringODBC(Optional ByVal pForceAsk As Boolean = False) As String
		If SBOcomp.UseTrusted = False Then
			If SQLLogin = "" OrElse pForceAsk Then
				Dim cAsk As AskSqlCon = New AskSqlCon
				cAsk.Login = SBOcomp.DbUserName
				If cAsk.ShowDialog = Windows.Forms.DialogResult.OK Then
					SQLLogin = cAsk.Login
					SQLPassword = cAsk.Pass
				End If
			End If
		End If

		If SBOcomp.UseTrusted = False Then
			Return ADONETTools.GetConnectionStringFromParameters(GetType(System.Data.Odbc.OdbcConnection), SBOcomp.Server, SQLLogin, SQLPassword, SBOcomp.UseTrusted, SBOcomp.CompanyDB, ADONETTools.en_DataServerTypes.MSSQL2012)
		End If
		Return ADONETTools.GetConnectionStringFromParameters(GetType(System.Data.Odbc.OdbcConnection), SBOcomp.Server, "", "", SBOcomp.UseTrusted, SBOcomp.CompanyDB, ADONETTools.en_DataServerTypes.MSSQL2012)

	End Function

	''' <summary>
	''' pCn supplies only its runtime type to select the connection-string format, so it must not be
	''' Nothing, because GetType would throw on it.
	''' </summary>
	Public Shared Function GetConnectionString(ByVal pCn As Object, Optional ByVal pForceAsk As Boolean = False) As String
		' We should better check
		' HowTo : http://support.microsoft.com/kb/237677

		'Server=myServerAddress;Database=myDataBase;User Id=myUsername;Password=myPassword;

		If SBOcomp.UseTrusted = False Then
			If SQLLogin = "" OrElse pForceAsk Then
				Dim cAsk As AskSqlCon = New AskSqlCon
				cAsk.Login = SBOcomp.DbUserName
				If cAsk.ShowDialog = Windows.Forms.DialogResult.OK Then
					SQLLogin = cAsk.Login
					SQLPassword = cAsk.Pass
				End If
			End If
		End If

		Dim lDataServerType As ADONETTools.en_DataServerTypes
		' For example, dst_MSSQL2014 maps to MSSQL2014. Any server type not listed falls to
		' MSSQL2019.
		Select Case SBOcomp.DbServerType
			Case BoDataServerTypes.dst_HANADB
				lDataServerType = ADONETTools.en_DataServerTypes.HANADB
			Case BoDataServerTypes.dst_MSSQL
				lDataServerType = ADONETTools.en_DataServerTypes.MSSQL
			Case BoDataServerTypes.dst_MSSQL2005
				lDataServerType = ADONETTools.en_DataServerTypes.MSSQL2005
			Case BoDataServerTypes.dst_MSSQL2008
				lDataServerType = ADONETTools.en_DataServerTypes.MSSQL2008
			Case BoDataServerTypes.dst_MSSQL2012
				lDataServerType = ADONETTools.en_DataServerTypes.MSSQL2012
			Case BoDataServerTypes.dst_MSSQL2014
				lDataServerType = ADONETTools.en_DataServerTypes.MSSQL2014
			Case BoDataServerTypes.dst_MSSQL2016
				lDataServerType = ADONETTools.en_DataServerTypes.MSSQL2016
			Case Else
				lDataServerType = ADONETTools.en_DataServerTypes.MSSQL2019
		End Select

		Dim lCnStr As String = ""
		If SBOcomp.UseTrusted = False Then
			lCnStr = ADONETTools.GetConnectionStringFromParameters(pCn.GetType, SBOcomp.Server, SQLLogin, SQLPassword, SBOcomp.UseTrusted, SBOcomp.CompanyDB, lDataServerType)
		Else
			lCnStr = ADONETTools.GetConnectionStringFromParameters(pCn.GetType, SBOcomp.Server, "", "", SBOcomp.UseTrusted, SBOcomp.CompanyDB, lDataServerType)
		End If

		Return lCnStr
	End Function

	''' <summary>
	''' Tries the current save mode, then Global_Registre, then Database, and finally the original
	''' mode with a forced prompt. Only an exception from that last Open reaches the caller.
	''' </summary>
	Public Shared Function GetADOcnx() As ADODB.Connection
		Dim xADOCnSBO As ADODB.Connection
		' Created by its class, not by CLSID 00000514-0000-0010-8000-00AA006D2EA4 (no COM on Mono).
		xADOCnSBO = New ADODB.Connection
		xADOCnSBO.ConnectionString = GetConnectionString()
		Try
			xADOCnSBO.Open()
		Catch ex As Exception
			Dim lSqlSaveMode As enSQLSaveMode = SQLSaveMode
			' SQLSaveMode is shared state, so the fallback attempts change how
			' SQLLogin/SQLPassword are read during the retries. The original mode is restored on
			' success at the end and before the last attempt.
			SQLSaveMode = enSQLSaveMode.Global_Registre
			Try
				xADOCnSBO.ConnectionString = GetConnectionString()
				xADOCnSBO.Open()
			Catch exx As Exception
				SQLSaveMode = enSQLSaveMode.Database
				Try
					xADOCnSBO.ConnectionString = GetConnectionString()
					xADOCnSBO.Open()
				Catch exxx As Exception
					SQLSaveMode = lSqlSaveMode
					xADOCnSBO.ConnectionString = GetConnectionString(True)
					xADOCnSBO.Open()
				End Try
			End Try
			SQLSaveMode = lSqlSaveMode
		End Try
		' For the IsB1HVersion case, SET SCHEMA makes the company database the session default, so
		' unqualified table names resolve there.
		If IsB1HVersion Then xADOCnSBO.Execute("SET SCHEMA " & SBOcomp.CompanyDB)
		' The opened connection is also stored in ADO.ADOcnSBO, so later shared ADO calls reuse
		' this one.
		ADO.ADOcnSBO = xADOCnSBO
		Return xADOCnSBO
	End Function

	''' <summary>
	''' Uses the same retry chain as GetADOcnx, but for a SqlConnection string without provider
	''' info. The caller receives an open connection that is not stored anywhere else and must close
	''' it.
	''' </summary>
	Public Shared Function GetSQLDataConnexion() As SqlConnection
		Dim lCn As New SqlConnection
		lCn.ConnectionString = GetConnectionString(False, False)
		Try
			lCn.Open()
		Catch ex As Exception
			Dim lSqlSaveMode As enSQLSaveMode = SQLSaveMode
			SQLSaveMode = enSQLSaveMode.Global_Registre
			Try
				lCn.ConnectionString = GetConnectionString(False, False)
				lCn.Open()
			Catch exx As Exception
				SQLSaveMode = enSQLSaveMode.Database
				Try
					lCn.ConnectionString = GetConnectionString(False, False)
					lCn.Open()
				Catch exxx As Exception
					SQLSaveMode = lSqlSaveMode
					lCn.ConnectionString = GetConnectionString(True, False)
					lCn.Open()
				End Try
			End Try
			SQLSaveMode = lSqlSaveMode
		End Try

		Return lCn
	End Function


End Class
