Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

''' <summary>
''' Classe outils pour opérations de base et facilitation d'emploi d'ADO
''' </summary>
''' <remarks></remarks>
Public Class ADOTools

    ''' <summary>
    ''' Shared by every caller and thread. CopyTable and AddIndex_Access set all three fields, while
    ''' the background executor sets only the string and source.
    ''' </summary>
    Public Shared LastErrorNum As Integer
    Public Shared LastErrorString As String
    Public Shared LastErrorSource As String

    ''' <summary>
    ''' The numeric values do not follow version order. CBLoadServerType lists members through
    ''' Enum.GetValues, which sorts by value: MSSQL, MSSQL2005, MSSQL2008, MSSQL2012, MSSQL2014,
    ''' HANADB, MSSQL2016, MSSQL2017, MSSQL2019, MySQL, ACCESS.
    ''' </summary>
    Public Enum en_DataServerTypes
        MSSQL = 1
        MSSQL2005 = 4
        MSSQL2008 = 6
        MSSQL2012 = 7
        MSSQL2014 = 8
        MSSQL2016 = 10
        MSSQL2017 = 11
        MSSQL2019 = 15
        HANADB = 9
        MySQL = 3306
        ACCESS = 99001
    End Enum

    ''' <summary>
    ''' Shares its values with the detailed enum for MSSQL, HANADB and MySQL, and has no ACCESS
    ''' member.
    ''' </summary>
    Public Enum en_DataServerTypesSimple
        MSSQL = 1
        HANADB = 9
        MySQL = 3306
    End Enum

    ''' <summary>
    ''' Permet de récupérer le type simple à partir du type détaillé
    ''' </summary>
    Public Shared Function SimplifiedServerType(pServerType As en_DataServerTypes) As en_DataServerTypesSimple
        ' Every MSSQL variant maps to MSSQL. ACCESS reaches Case Else and throws, so
        ' ObjectDefinition, ObjectDropDefinition, ObjectsDependant and RenameSQLObject reject it
        ' before sending any SQL.
        Select Case pServerType
            Case en_DataServerTypes.MSSQL, en_DataServerTypes.MSSQL2005, en_DataServerTypes.MSSQL2008,
             en_DataServerTypes.MSSQL2012, en_DataServerTypes.MSSQL2014, en_DataServerTypes.MSSQL2016,
             en_DataServerTypes.MSSQL2017, en_DataServerTypes.MSSQL2019
                Return en_DataServerTypesSimple.MSSQL
            Case en_DataServerTypes.HANADB
                Return en_DataServerTypesSimple.HANADB
            Case en_DataServerTypes.MySQL
                Return en_DataServerTypesSimple.MySQL
            Case Else
                Throw New Exception("ADOTools.SimplifiedServerType : Le type de serveur '" & pServerType.ToString & "' n'est pas géré.")
        End Select
    End Function

    ''' <summary>
    ''' Construit une chaine de connexion ADO en fonction des paramètres donnés
    ''' </summary>
    ''' <param name="pPassword">Mot de passe utilisé pour l'authentification Windows ou SQL Server</param>
    ''' <param name="pServerType"> Type de serveur de données</param>
    ''' <remarks>Tested</remarks>
    Public Shared Function BuildConnectionString(pServer As String, pServerType As en_DataServerTypes, pLogin As String, pPassword As String,
                                                   pAuthWin As Boolean, Optional pDB As String = Nothing) As String
        Return GetConnectionStringFromParameters(pServer, pServerType, pLogin, pPassword, pAuthWin, pDB)
    End Function

    ''' <summary>
    ''' Construit une chaine de connexion ADO en fonction des paramètres donnés.
    ''' Cette chaine est alors utilisable pour se connecter à la base de données
    ''' </summary>
    ''' <param name="pServer">Nom ou Adresse IP du serveur SQL (+optionnellement: "\Port" (ex: pServer\2930))</param>
    ''' <param name="pServerType">Type de serveur de données</param>
    ''' <param name="pDB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetConnectionStringFromParameters(pServer As String, pServerType As en_DataServerTypes, pLogin As String,
                                                             pPassword As String, pAuthWin As Boolean,
                                                             Optional pDB As String = Nothing) As String

        Dim sCnxString As String = ""
        Dim sCnxstring_CatalogParameter As String
        Dim sCnxString_DataSourceServette As String
        Dim sCnxString_DBServette As String
        Dim modeHANASansServerPort As Boolean

        sCnxString_DataSourceServette = pServer
        sCnxString_DBServette = pDB
        modeHANASansServerPort = False

        ' Handles the form "DB@host:30013". Text before "@" becomes the database and text after it
        ' the server, replacing pDB. Example: "SALES@hdbhost:30013" gives server "hdbhost:30013"
        ' and database "SALES". The test runs for every server type, and pServer must not be
        ' Nothing.
        If sCnxString_DataSourceServette.Contains(":30013") AndAlso sCnxString_DataSourceServette.Contains("@") Then 'Si version lien HANA : IP:30013@DB
            sCnxString_DBServette = sCnxString_DataSourceServette.Substring(0, sCnxString_DataSourceServette.IndexOf("@"))
            sCnxString_DataSourceServette = sCnxString_DataSourceServette.Substring(sCnxString_DataSourceServette.IndexOf("@") + 1)
            modeHANASansServerPort = True
        End If


        'Choix de l'authentification
        If pAuthWin Then
            ' The placeholders are filled in at the end. The HANA branch below replaces this
            ' template entirely with its own UID/PWD form.
            sCnxString = "Integrated Security=SSPI;Data Source=$[SERVER]"
        Else
            sCnxString = "Data Source=$[SERVER];User ID=$[Login];Password=$[Password]"
        End If

        sCnxstring_CatalogParameter = ""
        ' Only the MSSQL variants and HANADB build a string. MySQL and ACCESS reach Case Else and
        ' throw.
        Select Case pServerType
            Case en_DataServerTypes.MSSQL2008
                sCnxString = "Provider=SQLNCLI10;" & sCnxString
                sCnxstring_CatalogParameter = "Initial Catalog=$[DB]"

            Case en_DataServerTypes.MSSQL2012, en_DataServerTypes.MSSQL2014, en_DataServerTypes.MSSQL2016,
                 en_DataServerTypes.MSSQL2017, en_DataServerTypes.MSSQL2019
                sCnxString = "Provider=SQLNCLI11;" & sCnxString
                sCnxstring_CatalogParameter = "Initial Catalog=$[DB]"

            Case en_DataServerTypes.MSSQL, en_DataServerTypes.MSSQL2005
                sCnxString = "Provider=SQLNCLI;" & sCnxString
                sCnxstring_CatalogParameter = "Initial Catalog=$[DB]"

            Case en_DataServerTypes.HANADB
                If Objets.Is64BitProcess Then
                    sCnxString = "DRIVER={HDBODBC};UID=$[Login];PWD=$[Password];SERVERNODE=$[SERVER]"
                Else
                    sCnxString = "DRIVER={HDBODBC32};UID=$[Login];PWD=$[Password];SERVERNODE=$[SERVER]"
                End If
                ' DATABASENAME is used when the database came from the "@" form, DATABASE
                ' otherwise.
                If modeHANASansServerPort Then
                    sCnxstring_CatalogParameter = "DATABASENAME=$[DB]"
                Else
                    sCnxstring_CatalogParameter = "DATABASE=$[DB]"
                End If

            Case Else
                Throw New Exception("ADOTools.GetConnectionStringFromParameters : Le type de serveur '" & pServerType.ToString & "'n'est pas géré.")
        End Select

        'Traitement des paramètres systématiques
        sCnxString = sCnxString.Replace("$[SERVER]", sCnxString_DataSourceServette)
        ' The catalog part is appended only when a database name is known; Nothing or "" leaves it
        ' out. Example: "SRV\INST", MSSQL2012, login "user1", password "pw1", DB "Sales" gives
        ' "Provider=SQLNCLI11;Data Source=SRV\INST;User ID=user1;Password=pw1;Initial
        ' Catalog=Sales".
        If Not String.IsNullOrEmpty(sCnxString_DBServette) Then
            sCnxString = (sCnxString & ";" & sCnxstring_CatalogParameter).Replace("$[DB]", sCnxString_DBServette)
        End If


        'Authentification : le modèle HANA garde UID/PWD même en authentification Windows
        sCnxString = sCnxString.Replace("$[Login]", pLogin).Replace("$[Password]", pPassword)

        Return sCnxString

    End Function

    ''' <summary>
    ''' Créé une connexion ADODB à partir des paramêtres transmis.
    ''' </summary>
    ''' <param name="pServer">Nom ou Adresse IP du serveur SQL (+optionnellement: "\Port" (ex: pServer\2930))</param>
    ''' <param name="pServerType">Type de serveur de données</param>
    ''' <param name="pLogin">Login utilisé pour l'authentification SQL Server</param>
    ''' <param name="pPassword">Mot de passe utilisé pour l'authentification Windows ou SQL Server</param>
    ''' <param name="pAuthWin">Détermine si l'authentification est Windows ou SQL Server</param>
    ''' <param name="pDB">Nom de la DB à ouvrir</param>
    ''' <remarks></remarks>
    Public Shared Function CreateADOCnx(pServer As String, pServerType As en_DataServerTypes, pLogin As String,
                                                      pPassword As String, pAuthWin As Boolean,
                                                      Optional pDB As String = Nothing) As ADODB.Connection
        Dim sCnxString As String
        Dim ADOcn As ADODB.Connection
        sCnxString = GetConnectionStringFromParameters(pServer, pServerType, pLogin, pPassword, pAuthWin, pDB)

        ADOcn = CreateADOCnx(sCnxString)
        ' Nothing compares equal to "" here, so a missing DB skips SET SCHEMA. pDB is used as
        ' passed, not a name parsed from the "DB@host" form.
        If pDB <> "" Then
            If pServerType = en_DataServerTypes.HANADB Then
                ADOcn.Execute("SET SCHEMA " & QuoteName(pDB, """", """"))
            End If
        End If
        Return ADOcn
    End Function

    Public Shared Function CreateADOCnx(pCnxString As String) As ADODB.Connection
        Dim ADOcn As ADODB.Connection

        ADOcn = New ADODB.Connection
        ADOcn.ConnectionString = pCnxString
        ' With a client cursor, recordsets on this connection report a real RecordCount, so
        ' GetRecordCount needs its COUNT fallback only for other cursors.
        ADOcn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ADOcn.Open()

        Return ADOcn
    End Function

    Private Shared Function QuoteName(pName As String, pOpen As String, pClose As String) As String
        ' Only the closing character is doubled, and Nothing is treated as an empty name.
        ' Examples: x]y with [ ] gives [x]]y], and a"b with double quotes gives "a""b".
        Return pOpen & If(pName, "").Replace(pClose, pClose & pClose) & pClose
    End Function

    ''' <summary>
    ''' Indique si le SQLServer supporte les Multiple StatementTypeEnum : ex: SELECT 1;SELECT 2
    ''' </summary>
    ''' <param name="pADOcn"></param>
    ''' <returns></returns>
    ''' <remarks>Voir : https://msdn.microsoft.com/en-us/library/ms378562(v=sql.105).aspx </remarks>
    Public Shared Function IsMultipleStatement(pADOcn As ADODB.Connection, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
        Dim Tb As ADODB.Recordset
        Dim sRequete As String

        Tb = New ADODB.Recordset
        Try
            sRequete = ""
            ' HANA needs FROM DUMMY for a SELECT without a table.
            If pServerType = en_DataServerTypes.HANADB Then
                sRequete = "SELECT 1 FROM DUMMY;SELECT 2 FROM DUMMY"
            Else
                sRequete = "SELECT 1;SELECT 2"
            End If
            Tb.Open(sRequete, pADOcn)
            Tb.Close()
            Return True

        Catch ex As Exception
            ' Any failure, including a broken connection, returns False. False does not tell
            ' "unsupported" apart from "failed".
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Cette fonction permet de récupérer la date système de SQL Server
    ''' </summary>
    ''' <param name="pADOcn">pADOcn</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetServerDateTime(pADOcn As ADODB.Connection, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As DateTime
        Dim Tb As ADODB.Recordset
        Dim dateSvr As DateTime


        Tb = New ADODB.Recordset
        ' ACCESS and every MSSQL variant share GETDATE. A NULL value makes CDate throw.
        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT NOW() FROM DUMMY", pADOcn)
            Case en_DataServerTypes.MySQL
                Tb.Open("SELECT NOW()", pADOcn)
            Case Else
                Tb.Open("SELECT GETDATE()", pADOcn)
        End Select
        dateSvr = CDate(Tb.Fields(0).Value)
        Tb.Close()

        Return dateSvr

    End Function

    ''' <summary>
    ''' Retourne la liste des DB contenues dans le SGBD
    ''' </summary>
    ''' <param name="pADOcn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataBasesList(ByRef pADOcn As ADODB.Connection, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As String()
        Dim arData As String() = {}
        Dim Tb As ADODB.Recordset

        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT ""SCHEMA_NAME"" FROM ""SYS"".""SCHEMAS""", pADOcn)
            Case en_DataServerTypes.MySQL
                Tb.Open("SELECT `SCHEMA_NAME` FROM `information_schema`.`SCHEMATA`", pADOcn)
            Case Else
                ' state 0 limits the list to online databases.
                Tb.Open("SELECT ""name"" FROM ""sys"".""databases"" WHERE ""state""=0", pADOcn)
        End Select

        Do While Not Tb.EOF
            ' ReDim grows the array by one per row: length 0 gives upper bound 0, so length 1. An
            ' empty result returns an empty array, never Nothing.
            ReDim Preserve arData(arData.Length)
            arData(arData.Length - 1) = Tb.Fields(0).Value.ToString
            Tb.MoveNext()
        Loop
        Tb.Close()

        Return arData

    End Function

    ''' <summary>
    ''' Indique si une DB existe ou non dans le SGBD
    ''' </summary>
    ''' <param name="pADOcn"></param>
    ''' <param name="pDataBaseName">Nom de la DB</param>
    ''' <returns></returns>
    ''' <remarks>OK</remarks>
    Public Shared Function DataBaseExists(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
        Dim Tb As ADODB.Recordset

        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT 1 FROM ""SYS"".""SCHEMAS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "'", pADOcn)
            Case en_DataServerTypes.MySQL
                Tb.Open("SELECT 1 FROM `information_schema`.`SCHEMATA` WHERE `SCHEMA_NAME` = '" & Objets.StrClean(pDataBaseName, False) & "'", pADOcn)
            Case Else
                Tb.Open("SELECT 1 FROM ""sys"".""databases"" WHERE ""name"" = '" & Objets.StrClean(pDataBaseName, False) & "'", pADOcn)
        End Select

        Dim bResult As Boolean
        bResult = Not Tb.EOF
        Tb.Close()
        Return bResult

    End Function

    ''' <summary>
    ''' Créé une DB dans le SGBD 
    ''' </summary>
    ''' <param name="pADOcn"></param>
    ''' <param name="pDataBaseName">Nom de la DB</param>
    ''' <remarks></remarks>
    Public Shared Sub CreateDataBase(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, Optional pIsHANA As Boolean = False, Optional pCollation As String = "")
        Dim memoExecute As String
        If pIsHANA Then
            ' On HANA a schema is created instead, and pCollation is ignored.
            pADOcn.Execute("CREATE SCHEMA """ & Objets.StrClean(pDataBaseName, False) & """")
        Else
            memoExecute = "CREATE DATABASE """ & Objets.StrClean(pDataBaseName, False) & """"
            ' The collation name is appended unquoted and must be a valid collation.
            If pCollation <> "" Then memoExecute = memoExecute & " COLLATE " & pCollation
            pADOcn.Execute(memoExecute)
        End If
    End Sub

    ''' <summary>
    ''' Change la DB courante dans le connecteur (commande "USE")
    ''' </summary>
    ''' <param name="pADOcn">Connecteur ADO</param>
    ''' <param name="pDataBaseName">Le nom de la DB</param>
    ''' <remarks></remarks>
    Public Shared Sub SetCurrentDataBase(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL)
        Select Case pServerType
            Case en_DataServerTypes.HANADB
                pADOcn.Execute("SET SCHEMA " & QuoteName(pDataBaseName, """", """"))
            Case en_DataServerTypes.MySQL
                pADOcn.Execute("USE " & QuoteName(pDataBaseName, "`", "`"))
            Case Else
                pADOcn.Execute("USE " & QuoteName(pDataBaseName, """", """"))
        End Select

    End Sub

    ''' <summary>
    ''' Retourne la liste des tables contenues dans la DB passée en paramètre
    ''' </summary>
    ''' <param name="pADOcn"></param>
    ''' <param name="pDataBaseName">Nom de la DB</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTablesFromDataBase(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, Optional pIsHANA As Boolean = False) As String()
        Dim arData As String() = {}
        Dim Tb As ADODB.Recordset

        Tb = New ADODB.Recordset

        If pIsHANA Then
            ' HANA keeps table types in SYS.TABLES as well. They are excluded here and found by
            ' TypeExists.
            Tb.Open("SELECT ""TABLE_NAME"" FROM ""SYS"".""TABLES"" WHERE ""SCHEMA_NAME"" = '" & Replace(pDataBaseName, "'", "''") & "' AND ""IS_USER_DEFINED_TYPE"" <> 'TRUE'", pADOcn)
        Else
            ' The three-part name reads another database without changing the current one. Names
            ' come back without schema.
            Tb.Open("SELECT ""name"" FROM " & QuoteName(pDataBaseName, """", """") & ".""sys"".""tables""", pADOcn)
        End If

        Do While Not Tb.EOF
            ReDim Preserve arData(arData.Length)
            arData(arData.Length - 1) = Tb.Fields(0).Value.ToString
            Tb.MoveNext()
        Loop
        Tb.Close()

        Return arData

    End Function

    Public Enum enumModes
        ModeCompatible
        ModeAccess
        ModeSQLServer
    End Enum

    ''' <summary>
    ''' Shared by every caller, so changing it affects all TableExists calls in the process.
    ''' </summary>
    Public Shared OptimizationMode As enumModes = enumModes.ModeCompatible

    ''' <summary>
    ''' Retourne l'existance d'une table dans une DB
    ''' </summary>
    ''' <param name="pADOcn"></param>
    ''' <param name="pTable"></param>
    ''' <returns></returns>
    ''' <remarks>ok sur SQL</remarks>
    Public Shared Function TableExists(ByRef pADOcn As ADODB.Connection, pTable As String) As Boolean

        ' Only ModeAccess changes the behavior. Any other value takes the ADOX path and, on
        ' failure, the query probe.
        If OptimizationMode = enumModes.ModeAccess Then
            Try
                'Méthode optimisée pour Access
                Dim Tb As ADODB.Recordset
                Dim sTable As String
                Tb = New ADODB.Recordset
                sTable = pTable
                ' WHERE 1=2 returns no row but fails when the table is missing. Any failure,
                ' including permissions or a bad name, is reported as "does not exist".
                If Not sTable.StartsWith("[") AndAlso Not sTable.StartsWith("""") Then sTable = "[" & sTable & "]"
                Tb.Open("SELECT * FROM " & sTable & " WHERE 1=2", pADOcn)
                Tb.Close()
                If Runtime.InteropServices.Marshal.IsComObject(Tb) Then Runtime.InteropServices.Marshal.ReleaseComObject(Tb)
                Tb = Nothing
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Try
                Dim ADOX As ADOX.Catalog
                Dim st As String
                Dim i As Integer
                ADOX = New ADOX.Catalog()

                st = pTable
                ' One bracket or quote is stripped from each end and the name uppercased. Example:
                ' "[Clients]" becomes "CLIENTS". With no tables at all, Tables(0) throws and the
                ' query probe below decides.
                If st.StartsWith("[") OrElse st.StartsWith("""") Then st = st.Substring(1)
                If st.EndsWith("]") OrElse st.EndsWith("""") Then st = st.Substring(0, st.Length - 1)
                st = st.ToUpper()

                ADOX.ActiveConnection = pADOcn
                i = 0
                While Not i >= ADOX.Tables.Count - 1 And Not ADOX.Tables(i).Name.ToUpper = st
                    i = i + 1
                End While
                Return ADOX.Tables(i).Name.ToUpper = st
            Catch ex As Exception
                ' Same probe as the Access path, but the name is wrapped in double quotes.
                Try
                    'Méthode non optimisée pour SQLServer
                    'en cas d'erreur (ADOX non disponible pour SQLServer), on fait une requete forcément en erreur si la table n'existe pas
                    Dim Tb As ADODB.Recordset
                    Dim sTable As String
                    Tb = New ADODB.Recordset
                    sTable = pTable
                    If Not sTable.StartsWith("[") AndAlso Not sTable.StartsWith("""") Then sTable = """" & sTable & """"
                    Tb.Open("SELECT * FROM " & sTable & " WHERE 1=2", pADOcn)
                    Tb.Close()
                    If Runtime.InteropServices.Marshal.IsComObject(Tb) Then Runtime.InteropServices.Marshal.ReleaseComObject(Tb)
                    Tb = Nothing
                    Return True
                Catch ex2 As Exception
                    Return False
                End Try
            End Try
        End If

    End Function

    ''' <summary>
    ''' Retourne l'existance d'une table dans une DB
    ''' </summary>
    ''' <param name="pADOcn"></param>
    ''' <param name="pDataBaseName">Base de données concernée</param>
    ''' <param name="pTableName">Nom de la table</param>
    ''' <returns></returns>
    ''' <remarks>ok sur SQL</remarks>
    Public Shared Function TableExists(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTableName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean

        Dim Tb As ADODB.Recordset
        Dim memoExecute As String
        Tb = New ADODB.Recordset
        memoExecute = ""
        Select Case pServerType
            Case en_DataServerTypes.HANADB
                memoExecute = "SELECT 1 FROM ""SYS"".""TABLES"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""TABLE_NAME"" = '" & Objets.StrClean(pTableName, False) & "'"
                Tb.Open(memoExecute, pADOcn)
            Case en_DataServerTypes.MySQL
                memoExecute = "SELECT 1 FROM `information_schema`.`TABLES` WHERE TABLE_SCHEMA = '" & Objets.StrClean(pDataBaseName, False) & "' AND TABLE_NAME='" & Objets.StrClean(pTableName, False) & "'"
                Tb.Open(memoExecute, pADOcn)
            Case Else
                Tb.Open("SELECT 1 FROM """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""tables"" WHERE ""name"" = '" & Objets.StrClean(pTableName, False) & "'", pADOcn)
        End Select

        Dim bResult As Boolean
        bResult = Not Tb.EOF
        Tb.Close()
        Return bResult

    End Function

    ''' <summary>
    ''' Retourne True si dans le recordset passé en paramètre : le champ existe 
    ''' </summary>
    ''' <param name="pRecordSet">Le recordset concerné</param>
    ''' <param name="pNomChamp">Le champ à tester (maj/min indifférent)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FieldExists(ByRef pRecordSet As ADODB.Recordset, pNomChamp As String) As Boolean
        Dim X As Integer

        pNomChamp = pNomChamp.ToUpper()

        X = 0
        ' An empty field list returns before Fields(0) is read. Names are compared
        ' case-insensitively through ToUpper.
        If pRecordSet.Fields.Count = 0 Then Return False
        Do While X < pRecordSet.Fields.Count - 1 And Not pRecordSet.Fields(X).Name.ToUpper = pNomChamp
            X = X + 1
        Loop


        Return pRecordSet.Fields(X).Name.ToUpper = pNomChamp
    End Function

    ''' <summary>
    ''' Retourne l'existance d'un champ dans une DB
    ''' </summary>
    ''' <param name="pADOcn">pADOcn</param>
    ''' <param name="pDataBaseName">Base de données contenant la table à contrôler</param>
    ''' <param name="pTableName">Nom de la table</param>
    ''' <param name="pColumnName">Nom de la colonne dont on veut vérifier l'existance</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ColumnExists(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTableName As String, pColumnName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
        Dim Tb As ADODB.Recordset
        Dim bResult As Boolean
        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT 1 FROM PUBLIC.TABLE_COLUMNS WHERE SCHEMA_NAME='" & Objets.StrClean(pDataBaseName, False) & "' AND TABLE_NAME='" & Objets.StrClean(pTableName, False) & "' AND COLUMN_NAME='" & Objets.StrClean(pColumnName, False) & "'", pADOcn)
                bResult = Not Tb.EOF
                Tb.Close()
            Case en_DataServerTypes.MySQL
                Tb.Open("SELECT 1 FROM `information_schema`.`COLUMNS` C WHERE TABLE_NAME = '" & Objets.StrClean(pTableName, False) & "' AND COLUMN_NAME = '" & Objets.StrClean(pColumnName, False) & "' AND TABLE_SCHEMA = '" & Objets.StrClean(pDataBaseName, False) & "'", pADOcn)
                bResult = Not Tb.EOF
                Tb.Close()
            ' For Access, the column list of an empty result decides. pDataBaseName is not used.
            Case en_DataServerTypes.ACCESS
                Tb.Open("SELECT * FROM [" & pTableName & "] WHERE 1=2", pADOcn)
                bResult = FieldExists(Tb, pColumnName)
                Tb.Close()
            Case Else
                Tb.Open("SELECT 1 FROM """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""columns"" WHERE OBJECT_NAME(""object_id"") = '" & Objets.StrClean(pTableName, False) & "' AND ""name"" = '" & Objets.StrClean(pColumnName, False) & "'", pADOcn)
                bResult = Not Tb.EOF
                Tb.Close()
        End Select

        Return bResult

    End Function

    ''' <summary>
    ''' Retourne l'état de la propriété NULL d'un champ
    ''' </summary>
    ''' <param name="pADOcn">pADOcn</param>
    ''' <param name="pDataBaseName">Base de données contenant la table à contrôler</param>
    ''' <param name="pTableName">Nom de la table</param>
    ''' <param name="pColumnName">Nom de la colonne dont on veut vérifier l'existance</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ColumnIsNullable(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTableName As String, pColumnName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
        Dim Tb As ADODB.Recordset
        Dim bResult As Boolean
        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT CASE WHEN ""IS_NULLABLE"" = 'TRUE' THEN 1 ELSE 0 END FROM PUBLIC.TABLE_COLUMNS WHERE SCHEMA_NAME='" & Objets.StrClean(pDataBaseName, False) & "' AND TABLE_NAME='" & Objets.StrClean(pTableName, False) & "' AND COLUMN_NAME='" & Objets.StrClean(pColumnName, False) & "'", pADOcn)
            Case en_DataServerTypes.MySQL
                Tb.Open("SELECT CASE WHEN IS_NULLABLE = 'YES' THEN 1 ELSE 0 END FROM `information_schema`.`COLUMNS` C WHERE TABLE_SCHEMA = '" & Objets.StrClean(pDataBaseName, False) & "' AND TABLE_NAME = '" & Objets.StrClean(pTableName, False) & "' AND COLUMN_NAME = '" & Objets.StrClean(pColumnName, False) & "'", pADOcn)
            Case Else
                Tb.Open("SELECT is_nullable FROM " & QuoteName(pDataBaseName, """", """") & ".""sys"".""columns"" WHERE OBJECT_NAME(""object_id"") = '" & Objets.StrClean(pTableName, False) & "' AND ""name"" = '" & Objets.StrClean(pColumnName, False) & "'", pADOcn)
        End Select

        ' The column must exist. With no row, reading Fields(0) at EOF raises an error. The HANA
        ' and MySQL queries return 1 or 0 through CASE, MSSQL a bit (Boolean).
        bResult = CBool(Tb.Fields(0).Value)
        Tb.Close()

        Return bResult

    End Function

    ''' <summary>
    ''' Retourne la taille d'une colonne
    ''' </summary>
    ''' <param name="pADOcn">pADOcn</param>
    ''' <param name="pDataBaseName">Base de données contenant la table à contrôler</param>
    ''' <param name="pTableName">Nom de la table</param>
    ''' <param name="pColumnName">Nom de la colonne dont on veut vérifier l'existance</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ColumnSize(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTableName As String, pColumnName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Integer
        Dim Tb As ADODB.Recordset
        Dim iResult As Integer
        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT COALESCE(""LENGTH"", 0) FROM PUBLIC.TABLE_COLUMNS WHERE SCHEMA_NAME='" & Objets.StrClean(pDataBaseName, False) & "' AND TABLE_NAME='" & Objets.StrClean(pTableName, False) & "' AND COLUMN_NAME='" & Objets.StrClean(pColumnName, False) & "'", pADOcn)
            Case en_DataServerTypes.MySQL
                ' Character length first, then numeric precision, then 0.
                Tb.Open("SELECT COALESCE(CHARACTER_MAXIMUM_LENGTH, COALESCE(NUMERIC_PRECISION, 0)) FROM `information_schema`.`COLUMNS` C WHERE TABLE_SCHEMA = '" & Objets.StrClean(pDataBaseName, False) & "' AND TABLE_NAME = '" & Objets.StrClean(pTableName, False) & "' AND COLUMN_NAME = '" & Objets.StrClean(pColumnName, False) & "'", pADOcn)
            Case Else
                Tb.Open("select prec from " & QuoteName(pDataBaseName, """", """") & ".""sys"".""syscolumns"" where OBJECT_NAME (id) = '" & Objets.StrClean(pTableName, False) & "' AND  ""name"" = '" & Objets.StrClean(pColumnName, False) & "'", pADOcn)
                ' prec is NULL for some types. The fallback max_length counts bytes, so
                ' nvarchar(50) gives 100 and a max type gives -1.
                If Tb.Fields(0).Value Is DBNull.Value Then
                    Tb.Close()
                    Tb.Open("SELECT COALESCE(max_length, 0) FROM " & QuoteName(pDataBaseName, """", """") & ".""sys"".""columns"" WHERE OBJECT_NAME(""object_id"") = '" & Objets.StrClean(pTableName, False) & "' AND ""name"" = '" & Objets.StrClean(pColumnName, False) & "'", pADOcn)
                End If
        End Select

        ' Plafonné à Integer.MaxValue (LONGTEXT MySQL : 4294967295)
        iResult = CInt(Math.Min(CDbl(Tb.Fields(0).Value), Integer.MaxValue))
        Tb.Close()

        Return iResult
    End Function

    ''' <summary>
    ''' Retourne le nom de la colonne identity de la table.
    ''' ie: AutoNum dans Access ou identity(x, y) dans SQL Server. Retourne chaîne vide si colonne non trouvée 
    ''' </summary>
    ''' <param name="pADOcn">Connexion ADO à la base de données source.</param>
    ''' <remarks></remarks>
    Public Shared Function ColumnIdentityFormTable(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTableName As String, Optional pIsHANA As Boolean = False) As String
        Dim Tb As ADODB.Recordset
        Dim sResult As String

        Tb = New ADODB.Recordset

        If pIsHANA Then
            ' HANA finds BY DEFAULT identities only, and only the first identity column is
            ' returned. No match gives "".
            Tb = pADOcn.Execute("SELECT ""COLUMN_NAME"" from ""SYS"".""COLUMNS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""TABLE_NAME"" = '" & Objets.StrClean(pTableName, False) & "' AND ""GENERATION_TYPE"" = 'BY DEFAULT AS IDENTITY'")
        Else
            Tb = pADOcn.Execute("select name from """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""columns"" where ""object_id"" = object_id('" & Objets.StrClean(pTableName, False) & "') and ""is_identity"" = 1")
        End If

        If Tb.EOF Then
            sResult = ""
        Else
            sResult = CStr(Tb.Fields(0).Value)
        End If
        Tb.Close()

        Return sResult

    End Function

    ''' <summary>
    ''' Indique si un type existe dans la base
    ''' </summary>
    ''' <param name="pADOCn">Connexion ADO.</param>
    ''' <param name="pTypeName">Nom du type à retrouver.</param>
    ''' <remarks></remarks>
    Public Shared Function TypeExists(ByRef pADOCn As ADODB.Connection, pDataBaseName As String, pTypeName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.HANADB) As Boolean
        Dim Tb As ADODB.Recordset
        Tb = New ADODB.Recordset

        ' Unlike the other checks, the default is HANADB, and only HANA is supported.
        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT 1 FROM ""SYS"".""TABLES"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""IS_USER_DEFINED_TYPE"" = 'TRUE' AND ""TABLE_NAME"" = '" & Objets.StrClean(pTypeName, False) & "'", pADOCn)
            Case Else
                Throw New Exception("ADOTools.TypeExists : Le type de serveur '" & pServerType.ToString & "' n'est pas géré.")
        End Select

        Dim bResult As Boolean
        bResult = Not Tb.EOF
        Tb.Close()
        Return bResult
    End Function

    ''' <summary>
    ''' Indique si une Procedure existe dans la base
    ''' </summary>
    ''' <param name="pADOCn">Connexion ADO.</param>
    ''' <param name="pProcedureName">Nom de la procedure à retrouver.</param>
    ''' <remarks></remarks>
    Public Shared Function ProcedureExists(ByRef pADOCn As ADODB.Connection, pDataBaseName As String, pProcedureName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
        Dim Tb As ADODB.Recordset
        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT 1 FROM ""SYS"".""PROCEDURES"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""PROCEDURE_NAME"" = '" & Objets.StrClean(pProcedureName, False) & "'", pADOCn)
            Case en_DataServerTypes.MySQL
                Tb.Open("SELECT 1 FROM `information_schema`.`ROUTINES` WHERE `ROUTINE_TYPE` = 'PROCEDURE' AND `ROUTINE_SCHEMA` = '" & Objets.StrClean(pDataBaseName, False) & "' AND `SPECIFIC_NAME` = '" & Objets.StrClean(pProcedureName, False) & "'", pADOCn)
            Case Else
                Tb.Open("SELECT 1 FROM """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""procedures"" WHERE ""name"" = '" & Objets.StrClean(pProcedureName, False) & "'", pADOCn)
        End Select

        Dim bResult As Boolean
        bResult = Not Tb.EOF
        Tb.Close()
        Return bResult
    End Function

    ''' <summary>
    ''' Retourne la liste des paramêtres présents dans la procedure
    ''' </summary>
    ''' <param name="pADOCn">Connexion ADO.</param>
    ''' <param name="pProcedureName">Nom de la Procedure à retrouver</param>
    ''' <remarks></remarks>
    Public Shared Function GetParametersOfProcedure(ByRef pADOCn As ADODB.Connection, pDataBaseName As String, pProcedureName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Microsoft.VisualBasic.Collection
        Dim Col As Microsoft.VisualBasic.Collection
        Dim Tb As ADODB.Recordset
        Col = New Microsoft.VisualBasic.Collection
        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT ""PARAMETER_NAME"" FROM ""SYS"".""PROCEDURE_PARAMETERS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""PROCEDURE_NAME"" = '" & Objets.StrClean(pProcedureName, False) & "' AND ""PARAMETER_TYPE"" = 'IN'", pADOCn)
            Case en_DataServerTypes.MySQL
                Throw New Exception("ADOTools.GetParametersOfProcedure : Le type de serveur '" & pServerType.ToString & "' n'est pas géré.")
            Case Else
                ' Parameter names start with "@", so the first character is dropped and the rest
                ' uppercased. Example: "@CustomerId" becomes "CUSTOMERID". HANA returns only IN
                ' parameters.
                Tb.Open("SELECT RIGHT(UPPER(p.name), LEN(p.name) - 1) AS ""name"" FROM """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""parameters"" p INNER JOIN """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""procedures"" pr ON pr.object_id = p.object_id WHERE pr.""name"" = '" & Objets.StrClean(pProcedureName, False) & "'", pADOCn)
        End Select

        Do While Not Tb.EOF
            ' The name is also the Collection key, and VB Collection keys ignore case. A repeated
            ' name throws.
            Col.Add(Tb.Fields(0).Value.ToString, Tb.Fields(0).Value.ToString)
            Tb.MoveNext()
        Loop
        Tb.Close()
        Return Col
    End Function

    ''' <summary>
    ''' Retourne la liste des paramêtres présents dans la fonction
    ''' </summary>
    ''' <param name="pADOCn">Connexion ADO.</param>
    ''' <param name="pFunctionName">Nom de la fonction à retrouver</param>
    ''' <remarks></remarks>
    Public Shared Function GetParametersOfFunction(ByRef pADOCn As ADODB.Connection, pDataBaseName As String, pFunctionName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Microsoft.VisualBasic.Collection
        Dim Col As Microsoft.VisualBasic.Collection
        Dim Tb As ADODB.Recordset
        Col = New Microsoft.VisualBasic.Collection
        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT ""PARAMETER_NAME"" FROM ""SYS"".""FUNCTION_PARAMETERS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""FUNCTION_NAME"" = '" & Objets.StrClean(pFunctionName, False) & "' AND ""PARAMETER_TYPE"" = 'IN'", pADOCn)
            Case en_DataServerTypes.MySQL
                Throw New Exception("ADOTools.GetParametersOfFunction : Le type de serveur '" & pServerType.ToString & "' n'est pas géré.")
            Case Else
                Tb.Open("SELECT RIGHT(UPPER(p.""name""), LEN(p.""name"") - 1) AS ""name"" FROM """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""parameters"" p INNER JOIN """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""objects"" o ON o.""object_id"" = p.""object_id"" WHERE o.""type"" IN (N'FN', N'IF', N'TF', N'FS', N'FT') AND o.""name"" = '" & Objets.StrClean(pFunctionName, False) & "'", pADOCn)
        End Select

        Do While Not Tb.EOF
            Col.Add(Tb.Fields(0).Value.ToString, Tb.Fields(0).Value.ToString)
            Tb.MoveNext()
        Loop
        Tb.Close()
        Return Col
    End Function

    ''' <summary>
    ''' Supprime une procedure
    ''' </summary>
    ''' <param name="pADOCn">Connexion ADO.</param>
    ''' <param name="pProcedureName">Nom de la Procedure à supprimer</param>
    ''' <remarks></remarks>
    Public Shared Sub DropProcedure(ByRef pADOCn As ADODB.Connection, pDataBaseName As String, pProcedureName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL)
        Dim memoExecute As String = ""

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                memoExecute = "DROP PROCEDURE """ & Objets.StrClean(pDataBaseName, False) & """.""" & Objets.StrClean(pProcedureName, False) & """"
            Case en_DataServerTypes.MySQL
                memoExecute = "DROP PROCEDURE `" & Objets.StrClean(pDataBaseName, False) & "`.`" & Objets.StrClean(pProcedureName, False) & "`"
            Case Else
                ' The MSSQL form ignores pDataBaseName and drops from the current database.
                memoExecute = "DROP PROCEDURE """ & Objets.StrClean(pProcedureName, False) & """"
        End Select

        pADOCn.Execute(memoExecute)
    End Sub

    ''' <summary>
    ''' Indique si une fonction existe dans la base
    ''' </summary>
    ''' <param name="pADOCn">Connexion ADO.</param>
    ''' <param name="pFunctionName">Nom de la fonction à retrouver.</param>
    ''' <remarks></remarks>
    Public Shared Function FunctionExists(ByRef pADOCn As ADODB.Connection, pDataBaseName As String, pFunctionName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
        Dim Tb As ADODB.Recordset
        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT 1 FROM ""SYS"".""FUNCTIONS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""FUNCTION_NAME"" = '" & Objets.StrClean(pFunctionName, False) & "'", pADOCn)
            Case en_DataServerTypes.MySQL
                Tb.Open("SELECT 1 FROM `information_schema`.`ROUTINES` WHERE `ROUTINE_TYPE` = 'FUNCTION' AND `ROUTINE_SCHEMA` = '" & Objets.StrClean(pDataBaseName, False) & "' AND `SPECIFIC_NAME` = '" & Objets.StrClean(pFunctionName, False) & "'", pADOCn)
            Case Else
                Tb.Open("SELECT 1 FROM """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""objects"" WHERE ""type"" IN (N'FN', N'IF', N'TF', N'FS', N'FT') AND ""NAME"" = '" & Objets.StrClean(pFunctionName, False) & "'", pADOCn)
        End Select

        Dim bResult As Boolean
        bResult = Not Tb.EOF
        Tb.Close()
        Return bResult
    End Function

    ''' <summary>
    ''' Supprime une function
    ''' </summary>
    ''' <param name="pADOCn">Connexion ADO.</param>
    ''' <param name="pFunctionName">Nom de la fonction à supprimer</param>
    ''' <remarks></remarks>
    Public Shared Sub DropFunction(ByRef pADOCn As ADODB.Connection, pDataBaseName As String, pFunctionName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL)
        Dim memoExecute As String = ""

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                memoExecute = "DROP FUNCTION """ & Objets.StrClean(pDataBaseName, False) & """.""" & Objets.StrClean(pFunctionName, False) & """"
            Case en_DataServerTypes.MySQL
                memoExecute = "DROP FUNCTION `" & Objets.StrClean(pDataBaseName, False) & "`.`" & Objets.StrClean(pFunctionName, False) & "`"
            Case Else
                ' The MSSQL form ignores pDataBaseName and drops from the current database.
                memoExecute = "DROP FUNCTION """ & Objets.StrClean(pFunctionName, False) & """"
        End Select

        pADOCn.Execute(memoExecute)
    End Sub

    ''' <summary>
    ''' Retourne l'existance d'une vue dans une DB
    ''' </summary>
    ''' <param name="pADOcn">pADOcn</param>
    ''' <param name="pDataBaseName">Nom de la base de données</param>
    ''' <param name="pViewName">Nom de la view</param>
    ''' <returns></returns>
    ''' <remarks>ok sur SQL</remarks>
    Public Shared Function ViewExists(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pViewName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
        Dim Tb As ADODB.Recordset
        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT 1 FROM ""SYS"".""VIEWS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""VIEW_NAME"" = '" & Objets.StrClean(pViewName, False) & "'", pADOcn)
            Case en_DataServerTypes.MySQL
                Tb.Open("SELECT 1 FROM `information_schema`.`VIEWS` WHERE `TABLE_SCHEMA` = '" & Objets.StrClean(pDataBaseName, False) & "' AND `TABLE_NAME` = '" & Objets.StrClean(pViewName, False) & "'", pADOcn)
            Case Else
                ' An empty database name checks the current database.
                If pDataBaseName <> "" Then
                    Tb.Open("SELECT 1 FROM """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""views"" WHERE ""name"" = '" & Objets.StrClean(pViewName, False) & "'", pADOcn)
                Else
                    Tb.Open("SELECT 1 FROM ""sys"".""views"" WHERE ""name"" = '" & Objets.StrClean(pViewName, False) & "'", pADOcn)
                End If
        End Select

        Dim bResult As Boolean
        bResult = Not Tb.EOF
        Tb.Close()
        Return bResult
    End Function

    ''' <summary>
    ''' Supprime une view
    ''' </summary>
    ''' <param name="pADOcn">Connexion ADO.</param>
    ''' <param name="pViewName">Nom de la View à supprimer</param>
    ''' <remarks></remarks>
    Public Shared Sub DropView(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pViewName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL)
        Dim memoExecute As String = ""

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                memoExecute = "DROP VIEW """ & Objets.StrClean(pDataBaseName, False) & """.""" & Objets.StrClean(pViewName, False) & """"
            Case en_DataServerTypes.MySQL
                memoExecute = "DROP VIEW `" & Objets.StrClean(pDataBaseName, False) & "`.`" & Objets.StrClean(pViewName, False) & "`"
            Case Else
                ' The MSSQL form ignores pDataBaseName and drops from the current database.
                memoExecute = "DROP VIEW """ & Objets.StrClean(pViewName, False) & """"
        End Select

        pADOcn.Execute(memoExecute)
    End Sub

    ''' <summary>
    ''' Indique si un Trigger existe dans la base
    ''' </summary>
    ''' <param name="pADOcn">Connexion ADO.</param>
    ''' <param name="pDataBaseName">Nom de la DB</param>
    ''' <param name="pTriggerName">Nom du trigger</param>
    ''' <remarks></remarks>
    Public Shared Function TriggerExists(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTriggerName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
        Dim Tb As ADODB.Recordset
        Tb = New ADODB.Recordset

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                Tb.Open("SELECT * FROM ""SYS"".""TRIGGERS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""TRIGGER_NAME"" = '" & Objets.StrClean(pTriggerName, False) & "'", pADOcn)
            Case en_DataServerTypes.MySQL
                Tb.Open("SELECT 1 FROM `information_schema`.`TRIGGERS` WHERE `TRIGGER_SCHEMA` = '" & Objets.StrClean(pDataBaseName, False) & "' AND `TRIGGER_NAME` = '" & Objets.StrClean(pTriggerName, False) & "'", pADOcn)
            Case Else
                ' The MSSQL lookup covers the dbo schema only.
                Tb.Open("SELECT 1 FROM """ & Objets.StrClean(pDataBaseName, False) & """.""sys"".""objects"" WHERE ""object_id"" = OBJECT_ID(N'[dbo].[" & Replace(pTriggerName, "'", "''") & "]') AND ""type"" = N'TR'", pADOcn)
        End Select

        Dim bResult As Boolean
        bResult = Not Tb.EOF
        Tb.Close()
        Return bResult
    End Function

    ''' <summary>
    ''' Supprime un trigger
    ''' </summary>
    ''' <param name="pADOcn">Connexion ADO.</param>
    ''' <param name="pDataBaseName">Nom de la DB</param>
    ''' <param name="pTriggerName">Nom de la Trigger à supprimer</param>
    ''' <remarks></remarks>
    Public Shared Sub DropTrigger(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTriggerName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL)
        Dim memoExecute As String = ""
        Dim sCurrentDB As String
        Select Case pServerType
            Case en_DataServerTypes.HANADB
                memoExecute = "DROP TRIGGER """ & Objets.StrClean(pDataBaseName, False) & """.""" & Objets.StrClean(pTriggerName, False) & """"
            Case en_DataServerTypes.MySQL
                memoExecute = "DROP TRIGGER `" & Objets.StrClean(pDataBaseName, False) & "`.`" & Objets.StrClean(pTriggerName, False) & "`"
            Case Else
                'vérification si on est déjà dans la DB
                sCurrentDB = CStr(GetSelect(pADOcn, "SELECT db_name()"))
                If sCurrentDB <> pDataBaseName Then pADOcn.Execute("USE " & QuoteName(pDataBaseName, "[", "]"))
                memoExecute = "DROP TRIGGER """ & Objets.StrClean(pTriggerName, False) & """"
                If sCurrentDB <> pDataBaseName Then pADOcn.Execute("USE " & QuoteName(sCurrentDB, "[", "]"))
        End Select
        pADOcn.Execute(memoExecute)
    End Sub

    ''' <summary>
    ''' Ajoute un champ dans la table spécifiée
    ''' </summary>
    ''' <param name="pADOcn"></param>
    ''' <param name="pDataBaseName">Base de données contenant la table à modifier</param>
    ''' <param name="pTableName">Nom de la table</param>
    ''' <param name="pColumnName">Nom du champ à créer</param>
    ''' <param name="pType">Type du champ</param>
    ''' <remarks></remarks>
    Public Shared Sub AddColumn(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTableName As String, pColumnName As String, pType As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL)
        Dim memoCreate As String = ""

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                ' pType is inserted verbatim. HANA needs the column definition inside parentheses.
                memoCreate = "ALTER TABLE """ & Objets.StrClean(pDataBaseName, False) & """.""" & Objets.StrClean(pTableName, False) & """ ADD ( """ & Objets.StrClean(pColumnName, False) & """ " & pType & ")"
            Case en_DataServerTypes.MySQL
                memoCreate = "ALTER TABLE `" & Objets.StrClean(pDataBaseName, False) & "`.`" & Objets.StrClean(pTableName, False) & "` ADD `" & Objets.StrClean(pColumnName, False) & "` " & pType
            Case Else
                ' The empty schema part in db..table resolves to the default schema.
                memoCreate = "ALTER TABLE """ & Objets.StrClean(pDataBaseName, False) & """..""" & Objets.StrClean(pTableName, False) & """ ADD """ & Objets.StrClean(pColumnName, False) & """ " & pType
        End Select
        pADOcn.Execute(memoCreate)

    End Sub

    ''' <summary>
    ''' Modifie la définition d'un champ pour lui appliquer un nouveau type
    ''' </summary>
    ''' <param name="pADOcn"></param>
    ''' <param name="pDataBaseName">Base de données contenant la table à modifier</param>
    ''' <param name="pTableName">Nom de la table</param>
    ''' <param name="pColumnName">Nom du champ à créer</param>
    ''' <param name="pType">Type du champ</param>
    ''' <remarks></remarks>
    Public Shared Sub ModifyColumn(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTableName As String, pColumnName As String, pType As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL)
        Dim memoCreate As String = ""

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                memoCreate = "ALTER TABLE """ & Objets.StrClean(pDataBaseName, False) & """.""" & Objets.StrClean(pTableName, False) & """ ALTER ( """ & Objets.StrClean(pColumnName, False) & """ " & pType & ")"
            Case en_DataServerTypes.MySQL
                memoCreate = "ALTER TABLE `" & Objets.StrClean(pDataBaseName, False) & "`.`" & Objets.StrClean(pTableName, False) & "` MODIFY `" & Objets.StrClean(pColumnName, False) & "` " & pType
            Case Else
                memoCreate = "ALTER TABLE """ & Objets.StrClean(pDataBaseName, False) & """.." & Objets.StrClean(pTableName, False) & " ALTER COLUMN """ & Objets.StrClean(pColumnName, False) & """ " & pType
        End Select

        pADOcn.Execute(memoCreate)

    End Sub

    ''' <summary>
    ''' Modifie le deuxième paramètre(nom du champ) dans la table concernée.
    ''' </summary>
    ''' <param name="ADOcn">pADOcn</param>
    ''' <param name="pTable">Nom de la table</param>
    ''' <param name="pAncienNom">Ancien nom du champ</param>
    ''' <param name="pNouveauNom">Nouveau nom du champ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RenommeChamp(ByRef ADOcn As ADODB.Connection, pTable As String, pAncienNom As String, pNouveauNom As String) As Boolean
        'Renommage du champ
        If pNouveauNom = pAncienNom Then Return True

        Dim ADOX As New ADOX.Catalog
        ADOX.ActiveConnection = ADOcn
        ADOX.Tables(pTable).Columns(pAncienNom).Name = pNouveauNom

        Return True

    End Function

    ''' <summary>
    ''' Retourne le nom avec la bonne casse pour les tables de type HANA(pDataBaseName MAJUSCULE, pTableName avec les majuscules correctes). Si la colonne est passée, lui aussi est traité
    ''' </summary>
    ''' <param name="pADOcn">Objet de connexion à la base</param>
    ''' <param name="pTableName">Nom de la table à traiter</param>
    ''' <param name="pColumnName">Nom de la colonne à traiter</param>
    ''' <remarks></remarks>
    Public Shared Function HANARestoreCase(pADOcn As ADODB.Connection, pTableName As String, Optional pColumnName As String = "") As String
        Dim tb As ADODB.Recordset = New ADODB.Recordset

        If pColumnName = "" Then
            ' Returns the stored spelling of a name matched case-insensitively. The table lookup
            ' spans all schemas, so the first match wins. With no match, reading the field at EOF
            ' raises an error.
            tb.Open("SELECT TABLE_NAME FROM PUBLIC.TABLES WHERE UCASE(TABLE_NAME)=UCASE('" & Replace(pTableName, "'", "''") & "')", pADOcn)
        Else
            ' For a column, the table name must already be in its stored case, because TABLE_NAME
            ' is compared exactly.
            tb.Open("SELECT COLUMN_NAME FROM PUBLIC.TABLE_COLUMNS WHERE TABLE_NAME='" & Replace(pTableName, "'", "''") & "' AND UCASE(COLUMN_NAME)=UCASE('" & Replace(pColumnName, "'", "''") & "')", pADOcn)
        End If

        HANARestoreCase = Objets.GetStr(tb.Fields(0).Value, False)
        tb.Close()
    End Function

    ''' <summary>
    ''' Retourne la définition de la requete de création d'un Objet Sql. Retourne une chaîne vide si l'objet n'est pas trouvé
    ''' </summary>
    ''' <param name="pADOcn">Connexion SQL.</param>
    ''' <param name="pDataBaseName">Base contenant l'objet Sql.</param>
    ''' <param name="pObjectName">Nom de l'Objet Sql.</param>
    ''' <remarks></remarks>
    Public Shared Function ObjectDefinition(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pObjectName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As String
        Dim sType As String
        Dim pServerTypeSimple As en_DataServerTypesSimple = SimplifiedServerType(pServerType)
        Select Case pServerTypeSimple
            Case en_DataServerTypesSimple.HANADB
                'Détermination du type d'Objet SQL
                sType = CStr(GetSelect(pADOcn, "SELECT OBJECT_TYPE FROM PUBLIC.OBJECTS WHERE SCHEMA_NAME='" & Objets.StrClean(pDataBaseName, False) & "' AND OBJECT_NAME='" & Objets.StrClean(pObjectName, False) & "'"))
                ' The HANA object type chooses the catalog view. Example: "PROCEDURE" reads
                ' PUBLIC.PROCEDURES filtered on PROCEDURE_NAME. For a VIEW, DEFINITION holds only
                ' the query, so "CREATE VIEW "name" AS " is prepended.
                Return CStr(GetSelect(pADOcn, "SELECT CASE WHEN '" & sType & "'='VIEW' THEN 'CREATE VIEW """ & pObjectName & """ AS ' ELSE '' END || DEFINITION FROM PUBLIC." & sType & "S WHERE SCHEMA_NAME='" & Objets.StrClean(pDataBaseName, False) & "' AND " & sType & "_NAME='" & Objets.StrClean(pObjectName, False) & "'"))
            Case en_DataServerTypesSimple.MSSQL
                ' sys.sql_modules holds the full CREATE text of modules only, so a table yields
                ' "". The name is matched without schema, and GetSelect returns "" when nothing
                ' matches.
                Return CStr(GetSelect(pADOcn, "SELECT DEFINITION FROM " & QuoteName(pDataBaseName, "[", "]") & ".sys.sql_modules T1 INNER JOIN " & QuoteName(pDataBaseName, "[", "]") & ".sys.objects T2 ON T2.object_id=T1.object_id WHERE name='" & Objets.StrClean(pObjectName, False) & "'"))
            Case Else
                Throw New Exception("ADOTools.ObjectDefinition : Le type de serveur '" & pServerType.ToString & "' n'est pas géré.")
        End Select

    End Function

    ''' <summary>
    ''' Retoune la requete permettant de supprimer un Objet Sql. Retourne une chaîne vide si l'objet n'est pas trouvé.
    ''' </summary>
    ''' <param name="pADOcn">Connexion SQL.</param>
    ''' <param name="pDataBaseName">Base contenant l'objet Sql.</param>
    ''' <param name="pObjectName">Nom de l'Objet Sql.</param>
    ''' <remarks></remarks>
    Public Shared Function ObjectDropDefinition(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pObjectName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As String
        Dim sType As String
        Dim pServerTypeSimple As en_DataServerTypesSimple = SimplifiedServerType(pServerType)
        Select Case pServerTypeSimple
            Case en_DataServerTypesSimple.HANADB
                'Détermination du type d'Objet SQL
                sType = CStr(GetSelect(pADOcn, "SELECT OBJECT_TYPE FROM PUBLIC.OBJECTS WHERE SCHEMA_NAME='" & Objets.StrClean(pDataBaseName, False) & "' AND OBJECT_NAME='" & Objets.StrClean(pObjectName, False) & "'"))
                ' Example: a HANA view V1 gives DROP VIEW "V1". The type text comes straight from
                ' PUBLIC.OBJECTS.
                Return "DROP " & sType & " """ & pObjectName & """"
            Case en_DataServerTypesSimple.MSSQL
                ' Example: a view vClients gives "DROP VIEW [vClients]". Only types FN, IF, TF, V,
                ' P and U are mapped. Any other type makes the string NULL, and CStr then throws
                ' on the DBNull result. pDataBaseName is not used: sys.objects of the current
                ' database is read.
                Return CStr(GetSelect(pADOcn, "select 'DROP '+CASE WHEN [type] IN ('FN','IF','TF') THEN 'FUNCTION' WHEN [type]='V' THEN 'VIEW' WHEN [type]='P' THEN 'PROCEDURE' WHEN [type]='U' THEN 'TABLE' END+' ['+name+']' from sys.objects where name='" & Objets.StrClean(pObjectName, False) & "'"))
            Case Else
                Throw New Exception("ADOTools.ObjectDropDefinition : Le type de serveur '" & pServerType.ToString & "' n'est pas géré.")
        End Select
    End Function


    ''' <summary>
    ''' Liste les Objets Sql dépendant d'un autre.
    ''' </summary>
    ''' <param name="pADOcn">pADOcn</param>
    ''' <param name="pDataBaseName">Base contenant l'objet sql.</param>
    ''' <param name="pObjectName">Objet Sql.</param>
    ''' <remarks></remarks>
    Public Shared Function ObjectsDependant(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pObjectName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As DataTable
        Dim ServerTypeSimple As en_DataServerTypesSimple = SimplifiedServerType(pServerType)
        Dim ADOr As ADODB.Recordset
        ADOr = New ADODB.Recordset
        ObjectsDependant = New DataTable
        Dim sObjectName As String = pObjectName

        Select Case ServerTypeSimple
            Case en_DataServerTypesSimple.MSSQL

                If Not sObjectName.Contains(".") Then sObjectName = "dbo." & sObjectName
                Dim ColDB As String() = GetDataBasesList(pADOcn, en_DataServerTypes.MSSQL)
                Dim sSQLBoucle As String = ""
                ' "?" stands for each database name. COLLATE French_CI_AS gives the name column
                ' one collation in every branch, so UNION ALL across databases with different
                ' collations does not raise a collation conflict. A reference with no database
                ' name counts only in the branch scanning pDataBaseName itself.
                Dim sSQL As String = "SELECT '?', T2.name COLLATE French_CI_AS FROM [?].sys.sql_expression_dependencies T1 left join [?].sys.objects T2 on T2.object_id=t1.referencing_id where referenced_entity_name='" & Objets.StrClean(pObjectName, False) & "' and (referenced_database_name='" & Objets.StrClean(pDataBaseName, False) & "' or (referenced_database_name is null and '?'='" & Objets.StrClean(pDataBaseName, False) & "'))"
                For Each DB As String In ColDB
                    ' Example for databases A and B: "SELECT 'A', ... UNION ALL SELECT 'B', ...
                    ' UNION ALL ". The trailing separator is removed just after the loop. Result
                    ' columns: database name, and referencing object name.
                    sSQLBoucle &= sSQL.Replace("?", DB) & " UNION ALL "
                Next
                sSQLBoucle = Objets.StrRemoveEnd(sSQLBoucle, " UNION ALL ")
                Return QueryToDataTable(pADOcn, sSQLBoucle)

            Case en_DataServerTypesSimple.HANADB
                Return QueryToDataTable(pADOcn, "select dependent_schema_name, dependent_object_name from public.object_dependencies where base_schema_name='" & Objets.StrClean(pDataBaseName, False) & "' and base_object_name='" & Objets.StrClean(pObjectName, False) & "' and dependency_type=1")
            Case Else
                Throw New Exception("ADOTools.ObjectsDependant : Le type de serveur '" & pServerType.ToString & "' n'est pas géré.")
        End Select
    End Function

    ''' <summary>
    ''' Remplace dans une requete Sql un Objet Sql par un autre.
    ''' </summary>
    ''' <param name="pReqSql">Requete Sql.</param>
    ''' <param name="pAncienNom">Nom de l'Objet Sql à remplacer.</param>
    ''' <param name="pNouveauNom">Nom de l'Objet Sql de remplacement.</param>
    ''' <remarks></remarks>
    Public Shared Function ReplaceSQLObjectInReqSql(pReqSql As String, pAncienNom As String, pNouveauNom As String) As String
        'On isole ici les mots correspondant à l'Objet Sql, qui ne sont pas précédés ni d'un @ ni d'un - (nom échappé : @ et . y sont littéraux)
        Return Regex.Replace(pReqSql, "(?<![-@\w])" & Regex.Escape(pAncienNom) & "(?![-\w])", pNouveauNom.Replace("$", "$$"), RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Teste si une requete Sql contient un Objet Sql
    ''' </summary>
    ''' <param name="pReqSql">Requete Sql.</param>
    ''' <param name="pObjetSql">Objet Sql.</param>
    ''' <remarks></remarks>
    Public Shared Function ExistsSQLObjectInReqSql(pReqSql As String, pObjetSql As String) As String
        ' Same pattern as ReplaceSQLObjectInReqSql, so a name is found exactly where it would be
        ' replaced. It matches the name as a whole word, case-insensitively, when not preceded by
        ' "@" or "-" and not followed by "-". Example for Clients: "FROM dbo.Clients" and
        ' "[Clients]" match, while "@Clients" and "Clients-old" do not.
        Return Regex.IsMatch(pReqSql, "(?<![-@\w])" & Regex.Escape(pObjetSql) & "(?![-\w])", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Renomme un Objet Sql et tous les Objets dépendants en intégrant la procédure dans une transaction (ou supprime et recrée)
    ''' </summary>
    ''' <param name="pADOcn">Connexion Sql.</param>
    ''' <param name="pDataBaseName">Base de données concernée</param>
    ''' <param name="pAncienNom">Nom actuel de l'Objet Sql.</param>
    ''' <param name="pNouveauNom">Nouveau nom de l'Objet Sql.</param>
    ''' <param name="pFichierSauvegarde">Si renseigné, le code Sql des Objets dépendants sera sauvegardés dans ce fichier.</param>
    ''' <param name="pFichierCopieScriptDestination">Si renseigné, le code Sql exécuté sera copié dans ce fichier.</param>
    ''' <remarks></remarks>
    Public Shared Sub RenameSQLObject(pADOcn As ADODB.Connection, pDataBaseName As String, pAncienNom As String, pNouveauNom As String, Optional pFichierSauvegarde As String = "", Optional pFichierCopieScriptDestination As String = "", Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL2012)
        Dim ObjDepDef As DataTable
        Dim sDropObjDepBoucle, sNewCreateBoucle As String
        Dim sRow, sRowBoucle As DataRow
        Dim sDBEncours, sDBEncoursBoucle As String

        'Détermination des paramètres liés au type de serveur (SQL ou Hana)
        Dim bIsMSSQLNotHana As Boolean = SimplifiedServerType(pServerType) = en_DataServerTypesSimple.MSSQL

        'Obtention des Objets Dépendants
        sDropObjDepBoucle = ""
        sNewCreateBoucle = ""
        Dim sSQL As String = ""

        sDBEncours = pDataBaseName
        ' IIf evaluates both branches. That is harmless here because both are plain strings.
        sSQL = CType(IIf(bIsMSSQLNotHana, "USE [" & sDBEncours & "];" & vbCrLf, "SET SCHEMA """ & sDBEncours & """"), String)
        ' The connection is moved to the target database first, because on MSSQL
        ' ObjectDropDefinition reads sys.objects of the current database.
        pADOcn.Execute(sSQL)

        ObjDepDef = ObjectsDependant(pADOcn, pDataBaseName, pAncienNom, pServerType)

        ' Dependent definitions are saved before anything changes. A USE or SET SCHEMA line is
        ' written only when the database column differs from the previous row's.
        If pFichierSauvegarde <> "" Then
            Objets.FileWrite(pFichierSauvegarde, sSQL & vbCrLf, False, False, Nothing)
            Objets.FileWrite(pFichierSauvegarde, "--Objet Dépendant de " & pAncienNom & vbCrLf, True, False, Nothing)
            For Each sRow In ObjDepDef.Rows
                If sRow(0).ToString <> sDBEncours Then
                    sDBEncours = sRow(0).ToString
                    Objets.FileWrite(pFichierSauvegarde, CType(IIf(bIsMSSQLNotHana, "USE [" & sDBEncours & "];" & vbCrLf, "SET SCHEMA """ & sDBEncours & """;"), String), True, False, Nothing)
                End If
                ' Each definition ends with ";" and, for MSSQL, a GO line, which matches the batch
                ' splitting done by SqlExecuteScript.
                Objets.FileWrite(pFichierSauvegarde, ObjectDefinition(pADOcn, sRow(0).ToString, sRow(1).ToString, pServerType) & ";" & vbCrLf & CStr(IIf(bIsMSSQLNotHana, "GO" & vbCrLf, "")), True, False, Nothing)
            Next
        End If

        'Exécution des requêtes
        sDBEncours = pDataBaseName
        If bIsMSSQLNotHana Then sSQL = CType(IIf(bIsMSSQLNotHana, "USE [" & sDBEncours & "]" & vbCrLf, "SET SCHEMA """ & sDBEncours & """"), String)

        If pFichierCopieScriptDestination <> "" Then
            Objets.FileWrite(pFichierCopieScriptDestination, sSQL & ";" & vbCrLf, False, False, Nothing)
        End If
        pADOcn.Execute(sSQL)
        ' Order inside the transaction: first create the object under the new name, then drop and
        ' recreate each dependent with the name replaced, and finally drop the old object.
        ' Dependents are recreated only after the new name exists, and the old object is dropped
        ' only after every recreated dependent refers to the new name. Any failure rolls back the
        ' transaction and rethrows.
        Try
            pADOcn.BeginTrans()

            ' Every whole-word occurrence of the old name is replaced. Example: "CREATE VIEW vOld
            ' AS SELECT ..." with vOld to vNew becomes "CREATE VIEW vNew AS SELECT ...".
            sNewCreateBoucle = ReplaceSQLObjectInReqSql(ObjectDefinition(pADOcn, pDataBaseName, pAncienNom, pServerType), pAncienNom, pNouveauNom)
            If pFichierCopieScriptDestination <> "" Then Objets.FileWrite(pFichierCopieScriptDestination, sNewCreateBoucle & ";" & vbCrLf, True, False, Nothing)
            pADOcn.Execute(sNewCreateBoucle)

            sDBEncoursBoucle = pDataBaseName
            For Each sRowBoucle In ObjDepDef.Rows
                If sRowBoucle(0).ToString <> sDBEncoursBoucle Then
                    sDBEncoursBoucle = sRowBoucle(0).ToString
                    sSQL = CStr(IIf(bIsMSSQLNotHana, "USE [" & sDBEncoursBoucle & "]" & vbCrLf, "SET SCHEMA """ & sDBEncoursBoucle & """"))
                    Objets.FileWrite(pFichierCopieScriptDestination, sSQL & ";" & vbCrLf, True, False, Nothing)
                    pADOcn.Execute(sSQL)
                End If
                sDropObjDepBoucle = ObjectDropDefinition(pADOcn, sRowBoucle(0).ToString, sRowBoucle(1).ToString, pServerType)
                ' Both the drop text and the new definition are read from the catalog before the
                ' DROP runs, because the definition is gone once the object is dropped.
                sNewCreateBoucle = ReplaceSQLObjectInReqSql(ObjectDefinition(pADOcn, sRowBoucle(0).ToString, sRowBoucle(1).ToString, pServerType), pAncienNom, pNouveauNom)
                If pFichierCopieScriptDestination <> "" Then Objets.FileWrite(pFichierCopieScriptDestination, sDropObjDepBoucle & ";" & vbCrLf, True, False, Nothing)
                pADOcn.Execute(sDropObjDepBoucle)
                If pFichierCopieScriptDestination <> "" Then Objets.FileWrite(pFichierCopieScriptDestination, sNewCreateBoucle & ";" & vbCrLf, True, False, Nothing)
                pADOcn.Execute(sNewCreateBoucle)
            Next

            'Seule la table de travail est encore dans la mauvaise base de données
            If sDBEncoursBoucle <> pDataBaseName Then
                sDBEncoursBoucle = pDataBaseName
                sSQL = CStr(IIf(bIsMSSQLNotHana, "USE [" & sDBEncoursBoucle & "]" & vbCrLf, "SET SCHEMA """ & sDBEncoursBoucle & """"))
                If pFichierCopieScriptDestination <> "" Then Objets.FileWrite(pFichierCopieScriptDestination, sSQL & ";" & vbCrLf, True, False, Nothing)
                pADOcn.Execute(sSQL)
            End If
            sDropObjDepBoucle = ObjectDropDefinition(pADOcn, pDataBaseName, pAncienNom, pServerType)
            If pFichierCopieScriptDestination <> "" Then Objets.FileWrite(pFichierCopieScriptDestination, sDropObjDepBoucle & ";" & vbCrLf, True, False, Nothing)
            pADOcn.Execute(sDropObjDepBoucle)
            pADOcn.CommitTrans()
        Catch ex As Exception
            pADOcn.RollbackTrans()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Retourne la liste des colonnes faisants partie d'une clé primaire (champ Nullable=1), Sorting=PID pour respecter l'ordre des champs
    ''' </summary>
    ''' <param name="pADOcn">Objet de connexion à la base</param>
    ''' <remarks></remarks>
    Public Shared Function GetPrimaryKeysInDataBase(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As DataTable
        Dim sRequete As String = ""

        Select Case pServerType
            Case en_DataServerTypes.HANADB
                sRequete = "SELECT i.""SCHEMA_NAME"" AS ""SCHEMA"", i.""TABLE_NAME"" AS ""TABLE"", i.""INDEX_NAME"", ic.""POSITION"", ic.""COLUMN_NAME"" AS ""COLUMN"", i.""INDEX_TYPE"" AS ""TYPE"", i.""BTREE_FILL_FACTOR"" AS ""FILL_FACTOR"" FROM ""SYS"".""INDEXES"" i INNER JOIN ""SYS"".""INDEX_COLUMNS"" ic ON ic.""SCHEMA_NAME"" = i.""SCHEMA_NAME"" AND ic.""INDEX_NAME"" = i.""INDEX_NAME"" WHERE i.""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND i.""CONSTRAINT"" = 'PRIMARY KEY'"
            Case en_DataServerTypes.MySQL
                Throw New InvalidOperationException("La récupération des clés primaires dans MySQL n'est pas géré.")
            Case Else
                ' Reads the current database, not pDataBaseName, and orders by table then key
                ' position. The column alias differs by server: COLUMN on HANA, COLUMN_NAME here,
                ' so callers reading by name must allow for both.
                sRequete = "SELECT schema_name(ta.schema_id) AS ""SCHEMA"", ta.name AS ""TABLE"", ind.name AS ""INDEX_NAME"", indcol.key_ordinal AS ""POSITION"", col.name AS ""COLUMN_NAME"", ind.type_desc AS ""TYPE"", ind.fill_factor AS ""FILL_FACTOR"" " &
                                            "from sys.tables ta " &
                                            "inner join sys.indexes ind on ind.object_id = ta.object_id " &
                                            "inner join sys.index_columns indcol on indcol.object_id = ta.object_id and indcol.index_id = ind.index_id " &
                                            "inner join sys.columns col on col.object_id = ta.object_id and col.column_id = indcol.column_id " &
                                            "where ind.is_primary_key = 1 order by ta.name,indcol.key_ordinal"
        End Select

        Return ADOTools.QueryToDataTable(pADOcn, sRequete)
    End Function

    ''' <summary>
    ''' Retourne la liste des clés étrangères d'une table
    ''' </summary>
    ''' <param name="pADOcn">Objet de connexion à la base</param>
    ''' <param name="pDataBaseName">Nom de la base de données concernée</param>
    ''' <param name="pTableName">Nom de la table concernée</param>
    ''' <remarks></remarks>
    Public Shared Function GetForeignKeys(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTableName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Microsoft.VisualBasic.Collection
        Dim sRequete As String = ""
        Select Case pServerType
            Case en_DataServerTypes.HANADB
                sRequete = "SELECT ""CONSTRAINT_NAME"" FROM ""SYS"".""REFERENTIAL_CONSTRAINTS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""TABLE_NAME"" = '" & Objets.StrClean(pTableName, False) & "'"
            Case en_DataServerTypes.MySQL
                Throw New InvalidOperationException("La récupération des clés étrangères dans MySQL n'est pas géré.")
            Case Else
                ' Reads only enabled constraints of the current database. pDataBaseName is not
                ' used here.
                sRequete = "SELECT OBJECT_NAME(CONSTID) AS CONSTRAINT_NAME FROM SYSFOREIGNKEYS WITH (NOLOCK) WHERE OBJECTPROPERTY(CONSTID, 'CNSTISDISABLED') = 0 AND OBJECT_NAME(FKEYID)='" & Objets.StrClean(pTableName, False) & "'"
        End Select

        GetForeignKeys = New Microsoft.VisualBasic.Collection
        Dim dr As DataRow
        For Each dr In QueryToDataTable(pADOcn, sRequete).Rows
            ' Add without a key accepts repeated names.
            GetForeignKeys.Add(dr(0))
        Next

        Return GetForeignKeys
    End Function

    ''' <summary>
    ''' Retourne les paramètres d'une clé étrangère
    ''' </summary>
    ''' <param name="pADOcn">Objet de connexion à la base</param>
    ''' <param name="pDataBaseName">Nom de la base de données concernée</param>
    ''' <param name="pFKName">Nom de la clé étrangère</param>
    ''' <remarks></remarks>
    Public Shared Function GetForeignKeyDefinition(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pFKName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As FKDefinition
        Dim sRequete As String = ""
        Select Case pServerType
            Case en_DataServerTypes.HANADB
                sRequete = "SELECT ""TABLE_NAME"", ""COLUMN_NAME"", ""REFERENCED_SCHEMA_NAME"", ""REFERENCED_TABLE_NAME"", ""REFERENCED_COLUMN_NAME"", ""DELETE_RULE"" FROM ""SYS"".""REFERENTIAL_CONSTRAINTS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName, False) & "' AND ""CONSTRAINT_NAME"" = '" & Objets.StrClean(pFKName, False) & "'"
            Case Else
                Throw New InvalidOperationException("La récupération de la définition de la clé étrangère n'est pas géré.")
        End Select
        GetForeignKeyDefinition = New FKDefinition
        Dim dt As DataTable = QueryToDataTable(pADOcn, sRequete)


        ' Only the first row is copied, so a multi-column key gives its first column only. Column
        ' 2, the referenced schema, is not copied. An unknown name returns an object with empty
        ' fields and DeleteOnCascade False.
        If dt.Rows.Count > 0 Then
            GetForeignKeyDefinition.Name = pFKName
            GetForeignKeyDefinition.DataBaseName = pDataBaseName
            GetForeignKeyDefinition.TableName = dt.Rows(0)(0)
            GetForeignKeyDefinition.ColumnName = dt.Rows(0)(1)
            GetForeignKeyDefinition.Referenced_TableName = dt.Rows(0)(3)
            GetForeignKeyDefinition.Referenced_ColumnName = dt.Rows(0)(4)
            ' Only the exact rule text "CASCADE" sets the flag.
            GetForeignKeyDefinition.DeleteOnCascade = (dt.Rows(0)(5) = "CASCADE")
        End If

        Return GetForeignKeyDefinition
    End Function

    ''' <summary>
    ''' Plain holder filled by GetForeignKeyDefinition and read by AddForeignKey.
    ''' </summary>
    Public Class FKDefinition
        Public Name As String
        Public DataBaseName As String
        Public TableName As String
        Public ColumnName As String
        Public Referenced_TableName As String
        Public Referenced_ColumnName As String
        Public DeleteOnCascade As Boolean = False
    End Class

    ''' <summary>
    ''' Supprime une contrainte d'une table
    ''' </summary>
    ''' <param name="pADOcn">Objet de connexion à la base</param>
    ''' <param name="pDataBaseName">Nom de la base de données concernée</param>
    ''' <param name="pTableName">Nom de la table concernée</param>
    ''' <param name="pConstraintName">Nom de la contrainte</param>
    ''' <remarks></remarks>
    Public Shared Sub DropConstraint(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pTableName As String, pConstraintName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL)
        Dim sRequete As String = ""
        Select Case pServerType
            Case en_DataServerTypes.HANADB
                sRequete = "ALTER TABLE """ & Objets.StrClean(pDataBaseName, False) & """.""" & Objets.StrClean(pTableName, False) & """ DROP CONSTRAINT """ & Objets.StrClean(pConstraintName, False) & """"
            Case en_DataServerTypes.MySQL
                Throw New InvalidOperationException("La suppression de la clé étrangère n'est pas géré.")
            Case Else
                sRequete = "ALTER TABLE """ & Objets.StrClean(pDataBaseName, False) & """..""" & Objets.StrClean(pTableName, False) & """ DROP CONSTRAINT """ & Objets.StrClean(pConstraintName, False) & """"
        End Select
        pADOcn.Execute(sRequete)
    End Sub

    ''' <summary>
    ''' Créé une clé étrangère
    ''' </summary>
    ''' <param name="pADOcn">Objet de connexion à la base</param>
    ''' <remarks></remarks>
    Public Shared Sub AddForeignKey(ByRef pADOcn As ADODB.Connection, pDataBaseName As String, pFKDef As FKDefinition, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL)
        Dim sRequete As String = ""
        Select Case pServerType
            Case en_DataServerTypes.HANADB
                ' The constraint name is built from the definition rather than reused. Example:
                ' Orders.CustId referencing Customers.Id gives "FKOrders_CustId_Customers_Id". The
                ' referenced table is not schema-qualified, and pFKDef.Name and DataBaseName are
                ' not read.
                sRequete = "ALTER TABLE """ & Objets.StrClean(pDataBaseName, False) & """.""" & Objets.StrClean(pFKDef.TableName, False) & """ ADD CONSTRAINT ""FK" & Objets.StrClean(pFKDef.TableName, False) & "_" & Objets.StrClean(pFKDef.ColumnName, False) & "_" & Objets.StrClean(pFKDef.Referenced_TableName, False) & "_" & Objets.StrClean(pFKDef.Referenced_ColumnName, False) & """ FOREIGN KEY (""" & Objets.StrClean(pFKDef.ColumnName, False) & """) REFERENCES """ & Objets.StrClean(pFKDef.Referenced_TableName, False) & """(""" & Objets.StrClean(pFKDef.Referenced_ColumnName, False) & """)" & IIf(pFKDef.DeleteOnCascade, " ON DELETE CASCADE", "")
            Case Else
                Throw New InvalidOperationException("La création de la clé étrangère n'est pas géré.")
        End Select
        pADOcn.Execute(sRequete)
    End Sub

    ''' <summary>
    ''' Retourne le nombre d'enregistrements du RecordSet passé en paramètre.
    ''' ATTENTION : ADO retourne -1 si le recordset n'a pas été recompté.
    ''' on utilise donc une requête dédié si cette valeur est particulière.
    ''' </summary>
    ''' <param name="pADOcn">Connexion concernée</param>
    ''' <param name="pTb">RecordSet à tester</param>
    ''' <remarks></remarks>
    Public Shared Function GetRecordCount(ByRef pADOcn As ADODB.Connection, ByRef pTb As ADODB.Recordset) As Integer
        Dim ReqSql As String
        GetRecordCount = pTb.RecordCount
        ' -1 means ADO does not know the count. The source text is wrapped as a derived table, so
        ' it must be a SELECT valid in that position. Example: "SELECT * FROM T" becomes "SELECT
        ' COUNT(1) FROM (SELECT * FROM T)v".
        If GetRecordCount = -1 Then 'RecordCount non spécifié
            ReqSql = "SELECT COUNT(1) FROM (" + pTb.Source + ")v"
            Dim Tb As ADODB.Recordset = New ADODB.Recordset
            Tb.Open(ReqSql, pADOcn)
            GetRecordCount = Tb.Fields(0).Value
            Tb.Close()
        End If

    End Function

    ''' <summary>
    ''' Retourne la valeur numérique du champ tel que spécifié
    ''' </summary>
    ''' <param name="pRecordSet">Recordset à interroger</param>
    ''' <param name="pFieldName">Nom du champ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FGetVal(ByRef pRecordSet As ADODB.Recordset, pFieldName As String) As Double
        ' A missing field gives 0 rather than an error.
        If FieldExists(pRecordSet, pFieldName) Then Return Objets.GetVal(pRecordSet.Fields(pFieldName).Value, 0.0)

        'Return 0 si le recordset ne contient pas le champ passé en paramètre
        Return 0

    End Function

    ''' <summary>
    ''' Retourne la valeur texte du champ tel que spécifié
    ''' </summary>
    ''' <param name="pRecordSet">Recordset à interroger</param>
    ''' <param name="pFieldName">Nom du champ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FGetStr(ByRef pRecordSet As ADODB.Recordset, pFieldName As String) As String
        If FieldExists(pRecordSet, pFieldName) Then Return Objets.GetStr(pRecordSet.Fields(pFieldName).Value, False)

        'Return "" si le recordset ne contient pas le champ passé en paramètre
        Return ""

    End Function

    ''' <summary>
    ''' Retourne la valeur Date du champ tel que spécifié
    ''' </summary>
    ''' <param name="pRecordSet">Recordset à interroger</param>
    ''' <param name="pFieldName">Nom du champ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FGetDate(ByRef pRecordSet As ADODB.Recordset, pFieldName As String) As Date
        ' A missing field returns Nothing, which for Date is 1 January 0001, unlike the
        ' #12/31/1899# default passed for an existing field.
        If FieldExists(pRecordSet, pFieldName) Then Return Objets.GetDate(pRecordSet.Fields(pFieldName).Value, #12/31/1899#)

        'Return Nothing si le recordset ne contient pas le champ passé en paramètre
        Return Nothing

    End Function

    ''' <summary>
    ''' Retourne la valeur de la première colonne du premier enregistrement renvoyé par la requete SELECT désignée.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetSelect(ADOcn As ADODB.Connection, ReqSql As String) As Object
        Dim Tb As ADODB.Recordset

        Tb = New ADODB.Recordset
        Tb.Open(ReqSql, ADOcn)
        ' No row gives "" (a String). Otherwise the raw value is returned, which can be DBNull, so
        ' CStr on the result can throw.
        If Tb.EOF Then
            GetSelect = ""
        Else
            GetSelect = Tb.Fields(0).Value
        End If
        ' Releases the COM recordset at once instead of waiting for garbage collection.
        If Runtime.InteropServices.Marshal.IsComObject(Tb) Then Runtime.InteropServices.Marshal.ReleaseComObject(Tb)
        Tb = Nothing
    End Function

    ''' <summary>
    ''' Retourne les valeurs de la première colonne sous forme de collection
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetSelectToCollection(ADOcn As ADODB.Connection, ReqSql As String) As Microsoft.VisualBasic.Collection
        Dim Tb As ADODB.Recordset
        Tb = New ADODB.Recordset
        GetSelectToCollection = New Microsoft.VisualBasic.Collection

        Tb.Open(ReqSql, ADOcn)
        Do While Not Tb.EOF
            ' Values are added as read, DBNull included, without keys.
            GetSelectToCollection.Add(Tb.Fields(0).Value)
            Tb.MoveNext()
        Loop
        If Runtime.InteropServices.Marshal.IsComObject(Tb) Then Runtime.InteropServices.Marshal.ReleaseComObject(Tb)
        Tb = Nothing
    End Function

    ''' <summary>
    ''' Exécute la requete en tache de fond 
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub Proc_Background_Execute(ByRef ADOdestination As ADODB.Connection, ReqSql As String)
        ' All background statements, from any connection, run one at a time under this shared
        ' lock. Status and error text are written inside the lock.
        SyncLock Background_Execute_Lock
            ADOTools.LastErrorString = ""
            ADOTools.Background_Execute_Return = enBackground_Execute_Return.Running
            Try
                ' adCmdText combined with adExecuteNoRecords tells ADO not to build a recordset
                ' for the statement.
                ADOdestination.Execute(ReqSql, , ADODB.CommandTypeEnum.adCmdText Or ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                ADOTools.Background_Execute_Return = enBackground_Execute_Return.Ok
            Catch ex As Exception
                ADOTools.Background_Execute_Return = enBackground_Execute_Return.Failed
                ADOTools.LastErrorString = ex.Message
                ADOTools.LastErrorSource = ex.StackTrace
            End Try
        End SyncLock
    End Sub

    Public Enum enBackground_Execute_Return
        Running = 0
        Ok = 1
        Failed = 2
    End Enum

    ''' <summary>
    ''' SynchroQuerying takes the same lock, so its statements wait for any background statement in
    ''' progress.
    ''' </summary>
    Public Shared Background_Execute_Lock As New Object

    ''' <summary>
    ''' Holds the outcome of the most recent background statement only, shared by every caller.
    ''' </summary>
    Public Shared Background_Execute_Return As enBackground_Execute_Return

    Public Delegate Sub Delegate_Background_Execute(ByRef ADOdestination As ADODB.Connection, ReqSql As String)

    ''' <summary>
    ''' Delegate.BeginInvoke queues the call on a thread-pool thread. The outcome is read from
    ''' Background_Execute_Return and LastErrorString, not from EndInvoke.
    ''' </summary>
    Public Shared Background_Execute As New Delegate_Background_Execute(AddressOf Proc_Background_Execute)

    Public Shared Function CopyTable(ByVal ADOsource As ADODB.Connection, ByVal ADOdestination As ADODB.Connection, _
                                     ByVal pNomTable As String, Optional ByVal NomTableDestination As String = "*", _
                                     Optional ByVal ModeCompatibilite As String = "Access", _
                                     Optional ByRef pProgressBar As System.Windows.Forms.ProgressBar = Nothing, _
                                     Optional ByVal pFiltre As String = "", Optional ByVal pAppend As Boolean = False, _
                                     Optional ByRef pColErreurs As Microsoft.VisualBasic.Collection = Nothing, _
                                     Optional ByVal pDoNotRebuildTable As Boolean = False, _
                                     Optional ByVal pDoNotUseBrackets As Boolean = False, _
                                     Optional ByVal pForceMonoThread As Boolean = False _
                                     , Optional ByVal pSourceBracketOpen As String = "[" _
                                     , Optional ByVal pSourceBracketClose As String = "]" _
                                     , Optional ByVal pDestinationBracketOpen As String = "[" _
                                     , Optional ByVal pDestinationBracketClose As String = "]" _
                                     , Optional ByVal pDestinationIsHanaPleaseRestoreCases As Boolean = False) As Boolean
        Dim Tb As ADODB.Recordset
        Dim SQL As String
        Dim SQLInsert, ColChamp As System.Text.StringBuilder
        Dim i, NbChamps As Integer
        Dim amsg, Champ, NomTableSource, filtreSQL As String
        Dim bAccessCompatible, InsertEncours As Boolean
        Dim NbEnreg As Long = 0
        Dim ErrorCount As Integer = 0
        Tb = New ADODB.Recordset
        NomTableSource = pNomTable.Trim
        If pDoNotUseBrackets = False AndAlso Not NomTableSource.StartsWith(pSourceBracketOpen) Then NomTableSource = pSourceBracketOpen & NomTableSource & pSourceBracketClose
        Champ = ""
        filtreSQL = ""

        If pFiltre <> "" Then filtreSQL = " WHERE " & pFiltre

        'Gestion du nom de la table de destination
        If NomTableDestination = "*" Then NomTableDestination = pNomTable.Trim
        If pDoNotUseBrackets = False AndAlso Not NomTableDestination.StartsWith(pDestinationBracketOpen) Then NomTableDestination = pDestinationBracketOpen & NomTableDestination & pDestinationBracketClose

        ' From here on every runtime error jumps to Err_. This covers the progress count, the
        ' DROP, TRUNCATE and CREATE steps, and every insert run on this thread.
        On Error GoTo Err_

        'Initialisation de la barre de progression
        If pProgressBar IsNot Nothing Then
            Tb.Open("SELECT count(*) FROM " & NomTableSource & filtreSQL, ADOsource)
            pProgressBar.Maximum = Tb.Fields(0).Value
            Tb.Close()
        End If

        Tb = New ADODB.Recordset
        SQL = "SELECT * FROM " & NomTableSource & filtreSQL
        Tb.Open(SQL, ADOsource)
        NbChamps = Tb.Fields.Count - 1
        bAccessCompatible = ModeCompatibilite = "Access"

        If Not pAppend Then 'Si mode append à False *****
            If pDoNotRebuildTable Then
                'On vide la table de destination
                If TableExists(ADOdestination, NomTableDestination) Then
                    SQL = "TRUNCATE TABLE " & NomTableDestination
                    ADOdestination.Execute(SQL)
                End If
            Else
                'On supprime la table de destination
                If TableExists(ADOdestination, NomTableDestination) Then
                    SQL = "DROP TABLE " & NomTableDestination
                    ADOdestination.Execute(SQL)
                End If
            End If

            'On créer la table de destination
            If Not TableExists(ADOdestination, NomTableDestination) Then
                SQL = "CREATE TABLE " & NomTableDestination & " ("

                amsg = ""
                For i = 0 To NbChamps
                    ' Types 128 and 204 are left out both here and in the insert loop. The two
                    ' loops must keep the same column filter, or the column list and the value
                    ' list of each INSERT go out of step.
                    If Not (Tb.Fields(i).Type = 128) Then
                        If (Not (Tb.Fields(i).Type = 204)) Then
                            Champ = Objets.CleanNomChamp(Tb.Fields(i).Name)
                            If Champ.Length > 0 Then
                                If Not pDoNotUseBrackets Then
                                    amsg = amsg & ", " & pDestinationBracketOpen & Champ.Trim & pDestinationBracketClose & " "
                                Else
                                    amsg = amsg & ", " & Champ.Trim & " "
                                End If
                                Select Case Tb.Fields(i).Type
                                    Case 8, 129, 130, 200, 201, 202, 203 ' DBTYPE_STR ou DBTYPE_BSTR ou adWChar ou DBTYPE_WSTR - (Char)
                                        If Tb.Fields(i).DefinedSize = -1 Or (bAccessCompatible AndAlso (Tb.Fields(i).DefinedSize > 255 Or Tb.Fields(i).DefinedSize > 8000)) Then
                                            amsg = amsg & " text"
                                        Else
                                            amsg = amsg & " varchar(" & Str(Objets.Min(Tb.Fields(i).DefinedSize, 8000.0)).Trim & ")"
                                        End If
                                    Case 7, 133, 134, 135 'Date (temps)
                                        If ModeCompatibilite = "Access" Then
                                            amsg = amsg & " date"
                                        Else
                                            amsg = amsg & " datetime"
                                        End If
                                    Case 2, 3, 16, 17, 18, 19, 20, 21 ' adInteger, adSmallInt, adTinyInt,  adUnsignedTinyInt, adUnsignedSmallInt, adUnsignedInt
                                        amsg = amsg & " integer"
                                    Case 4, 5, 6, 14, 131, 139
                                        If ModeCompatibilite = "Access" Then
                                            amsg = amsg & " double"
                                        Else
                                            amsg = amsg & " real"
                                        End If
                                    Case 128, 204 'binaire
                                        amsg = amsg & " varbinary(" & Str(Objets.Min(Tb.Fields(i).DefinedSize, 255.0)).Trim & ")"
                                    Case 205
                                        amsg = amsg & " varbinary(" & Str(Objets.Min(Tb.Fields(i).DefinedSize, 255.0)).Trim & ")"
                                    Case 11
                                        amsg = amsg & " bit"
                                    Case Else
                                        frmMessageBoxOO.ShowMsg("ATTENTION: type " & Str(Tb.Fields(i).Type) & " inconnu !  -champ " & Tb.Fields(i).Name & " ignoré- ", 1, "OK", Nothing, Nothing, Nothing, frmMessageBoxOO.en_TypeMsg.avertissement)
                                End Select
                            End If
                        End If
                    End If
                Next
                SQL = SQL & Mid(amsg, 2) & ")"
                ADOdestination.Execute(SQL)

            End If
        End If 'Fin si mode append *****

        InsertEncours = False
        If pProgressBar IsNot Nothing Then pProgressBar.Value = 0

        ColChamp = New System.Text.StringBuilder
        Do While Not Tb.EOF

            ' The column list is built only for the first row and then reused, since every row of
            ' the recordset has the same fields. InsertEncours records that SQL already holds the
            ' finished "INSERT INTO ... (" prefix.
            If Not InsertEncours Then 'pas encore de préfix de requete
                SQL = "INSERT INTO " & NomTableDestination & " ("
            End If

            ColChamp.Remove(0, ColChamp.Length)
            ColChamp.Append(") VALUES (")

            For i = 0 To NbChamps
                If Not (Tb.Fields(i).Type = 128) Then
                    If (Not (Tb.Fields(i).Type = 204)) Then
                        Champ = Objets.CleanNomChamp(Tb.Fields(i).Name)
                        Dim Temp As Object = Tb.Fields(i).Value
                        If Champ.Length > 0 Then

                            'Gestion du nom du champ
                            If Not InsertEncours Then
                                If pDestinationIsHanaPleaseRestoreCases Then
                                    Champ = HANARestoreCase(ADOdestination, NomTableDestination.Replace("""", ""), Champ)
                                End If
                                If Not pDoNotUseBrackets Then
                                    SQL = SQL & " " & pDestinationBracketOpen & Champ.Trim & pDestinationBracketClose & ", "
                                Else
                                    SQL = SQL & Champ.Trim & ", "
                                End If
                            End If

                            'Gestion de la valeur du champ
                            Select Case Tb.Fields(i).Type
                                Case 8, 129, 130, 200, 201, 202, 203 ' DBTYPE_STR ou DBTYPE_BSTR (Char)
                                    ' A NULL text value is written as '' (empty string), not NULL.
                                    ' NULL numbers and booleans become 0. Only NULL dates stay
                                    ' NULL.
                                    If IsDBNull(Temp) Then
                                        ColChamp.Append("'',")
                                    Else
                                        ColChamp.Append("'")
                                        ColChamp.Append(Objets.GetStr(Temp, False).Replace("'", "''"))
                                        ColChamp.Append("',")
                                    End If
                                Case 7, 133, 134, 135 'Date (temps)
                                    If IsDBNull(Temp) Then
                                        ColChamp.Append("NULL,")
                                    Else
                                        If bAccessCompatible Then
                                            ' The Access literal is month first, then day, and the
                                            ' time of day is not copied.
                                            ColChamp.Append("#" & Format(Temp, "MM/dd/yyyy") & "#,")
                                        Else
                                            ColChamp.Append("'" & CDate(Temp).ToString("s") & "',") ' ISO 8601, entre quotes
                                        End If
                                    End If
                                ' Str always writes a period as the decimal separator, whatever
                                ' the regional settings, so the numeric literal stays valid SQL.
                                ' Its leading space before positive values, as in " 3.5", is
                                ' harmless inside VALUES.
                                Case 2, 3, 16, 17, 18, 19, 20, 21, 128, 131, 139  ' adSmallInt, adInteger
                                    If IsDBNull(Temp) Then
                                        ColChamp.Append("0,")
                                    Else
                                        ColChamp.Append(Str(Temp))
                                        ColChamp.Append(",")
                                    End If
                                Case 4, 5, 6, 14 ' adReal, adCurrency, adDouble
                                    If IsDBNull(Temp) Then
                                        ColChamp.Append("0,")
                                    Else
                                        ColChamp.Append(Str(Temp))
                                        ColChamp.Append(",")
                                    End If
                                Case 204 'adBinary
                                Case 11 'Bool
                                    If IsDBNull(Temp) Then
                                        ColChamp.Append("0,")
                                    Else
                                        If Temp = True Then
                                            ColChamp.Append("1,")
                                        Else
                                            ColChamp.Append("0,")
                                        End If
                                    End If
                                Case 205 'adImage
                                    'champ Image : Non transféré car non compatible access et SQl Server
                                    ColChamp.Append("NULL,")
                                Case Else
                                    frmMessageBoxOO.ShowMsg("ATTENTION: type " & Str(Tb.Fields(i).Type) & " inconnu !  -champ " & Tb.Fields(i).Name & " ignoré- ", 1, "OK", Nothing, Nothing, Nothing, frmMessageBoxOO.en_TypeMsg.avertissement)
                                    ColChamp.Append("NULL,")
                            End Select
                        End If
                    End If
                End If
            Next
            ' For the first row only, the trailing ", " is cut from the column list. Example:
            ' "INSERT INTO [T] ( [A],  [B], " becomes "INSERT INTO [T] ( [A],  [B]".
            If Not InsertEncours Then SQL = Strings.Left(SQL, Len(SQL) - 2)
            InsertEncours = True

            SQLInsert = New System.Text.StringBuilder
            SQLInsert.Append(SQL)
            ' ColChamp starts with ") VALUES (", which closes the column list, and its own
            ' trailing comma is dropped here. Example result: "INSERT INTO [T] ( [A],  [B]) VALUES
            ' ( 1,'x')".
            SQLInsert.Append(ColChamp.ToString(0, ColChamp.Length - 1))
            SQLInsert.Append(")")

            If pForceMonoThread Then
                ADOdestination.Execute(SQLInsert.ToString, , ADODB.CommandTypeEnum.adCmdText Or ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            Else
                ' The loop does not wait for this statement. A failure in it never reaches Err_:
                ' it only sets Background_Execute_Return to Failed and fills LastErrorString, so
                ' CopyTable can still return True.
                Background_Execute.BeginInvoke(ADOdestination, SQLInsert.ToString, Nothing, Nothing)
            End If

            NbEnreg = NbEnreg + 1
            If pProgressBar IsNot Nothing Then pProgressBar.Value = pProgressBar.Value + 1
            System.Windows.Forms.Application.DoEvents()
            Tb.MoveNext()
        Loop
        Tb.Close()
        CopyTable = True
        Exit Function
Err_:
        ' Two retries in total for this error number. The first and second times it occurs, Resume
        ' re-runs the failing statement. The third time, anywhere in the copy, execution falls
        ' through to error recording. ErrorCount is never reset between statements.
        If Err.Number = -2147467259 Then
            'Collision d'accès avec la base destination ?
            ErrorCount = ErrorCount + 1
            If ErrorCount < 3 Then
                Resume
            End If
        End If
        LastErrorNum = Err.Number
        LastErrorString = Err.Description
        LastErrorSource = Err.Source
        ' When a collection is supplied, each failure is stored and execution resumes after the
        ' failing statement, so one bad row does not end the copy. One error number is excluded
        ' from this and always ends the copy with False. Any error also ends the copy with False
        ' when pColErreurs is Nothing.
        If Not pColErreurs Is Nothing AndAlso ADOTools.LastErrorNum <> -2147217865 Then
            Dim Item As sErreurCopie
            Item.ErrNumber = Err.Number
            Item.ErrDescription = Err.Description
            Item.ErrSource = Err.Source
            Item.Requete = SQL
            pColErreurs.Add(Item)
            Resume Next
        End If
        CopyTable = False
    End Function

    ''' <summary>
    ''' One collected CopyTable failure. Requete holds whatever the SQL variable held when the error
    ''' was raised: the DDL text, or, for inserts after the first row, only the "INSERT INTO ... ("
    ''' prefix without values.
    ''' </summary>
    Public Structure sErreurCopie
        Public ErrNumber As Integer
        Public ErrDescription As String
        Public ErrSource As String
        Public Requete As String
    End Structure

    ''' <summary>
    ''' Recode un champ dans la table choisie
    ''' </summary>
    ''' <param name="pADOcn">ADOConnexion de la table à traiter</param>
    ''' <param name="pTable">Table à traiter</param>
    ''' <param name="pChamp">Champ devant être recodé</param>
    ''' <param name="pADOcnReco">ADOConnexion permettant de lire la table de reco (ne peut-être la même que pADOcn car elle est susceptible d'être modifiée)</param>
    ''' <param name="pTableReco">Table permettant de trouver la table de reco</param>
    ''' <param name="pChampSourceReco">Champ de reférence Source de la table de reco dans la table de travail</param>
    ''' <param name="pChampDestinationReco">Champ de reférence Destination de la table de reco à appliquer au champ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RecodeChamp(ByRef pADOcn As ADODB.Connection, pTable As String, pChamp As String, ByRef pADOcnReco As ADODB.Connection, pTableReco As String, Optional pChampSourceReco As String = "Source", Optional pChampDestinationReco As String = "Destination") As Boolean
        Dim tb As ADODB.Recordset
        tb = New ADODB.Recordset
        ' The column is replaced by a VARCHAR(255) copy. After recoding it is text whatever its
        ' former type, and it sits at the end of the column order. The copy runs before the DROP
        ' so the values survive.
        pADOcn.Execute("ALTER TABLE " & pTable & " ADD COLUMN MG2Stmp" & pChamp & " VARCHAR(255)")
        pADOcn.Execute("UPDATE " & pTable & " SET MG2Stmp" & pChamp & "=" & pChamp)
        System.Windows.Forms.Application.DoEvents()
        pADOcn.Execute("ALTER TABLE " & pTable & " DROP COLUMN " & pChamp)
        RenommeChamp(pADOcn, pTable, "MG2Stmp" & pChamp, pChamp)
        tb.Open("SELECT " & pChampSourceReco & "," & pChampDestinationReco & " FROM " & pTableReco, pADOcnReco)
        While Not tb.EOF
            ' Mappings run in the order they are read. A chain A→B then B→C turns A into C as
            ' well, because the second UPDATE also sees rows changed by the first.
            pADOcn.Execute("UPDATE " & pTable & " SET " & pChamp & "='" & Objets.StrClean(tb.Fields(pChampDestinationReco).Value.ToString, False) & "' WHERE " & pChamp & "='" & Objets.StrClean(tb.Fields(pChampSourceReco).Value.ToString, False) & "'")
            System.Windows.Forms.Application.DoEvents()
            tb.MoveNext()
        End While
        Return True

    End Function


    ''' <summary>
    ''' Retourne une table donnant les différences entre 2 tables.
    ''' </summary>
    ''' <param name="ChampCle">Nom du champ permettant de joindre les tables  </param>
    ''' <param name="ChampTitre">Nom d'un champ selectionné permetant d'identifier la ligne de façon expressive (texte) </param>
    ''' <remarks></remarks>
    Public Shared Function DiffTables(ADOcn1 As ADODB.Connection, ADOcn2 As ADODB.Connection, ReqSql1 As String, ReqSql2 As String, ChampCle As String, ChampCleWhere As String, ChampTitre As String) As String
        'ADOcn1 : Table de ref
        'ADOcn2 : Table à Contrôler
        Dim sResult As String = CStr(False)
        Dim dtRef As DataTable = QueryToDataTable(ReqSql1, ADOcn1)
        Dim dtCtrl As DataTable = QueryToDataTable(ReqSql2, ADOcn2)
        Dim sLignes As New List(Of String)
        ' Les lignes à contrôler sont rangées par clé ; celles qui restent après le parcours de la table de ref en sont absentes.
        Dim LignesCtrl As New Dictionary(Of String, DataRow)
        For Each r As DataRow In dtCtrl.Rows : LignesCtrl(r(ChampCle).ToString) = r : Next
        For Each r As DataRow In dtRef.Rows
            Dim sCle As String = r(ChampCle).ToString
            If Not LignesCtrl.ContainsKey(sCle) Then
                sLignes.Add(r(ChampTitre).ToString & " (" & sCle & ") : absente de la table à contrôler")
            Else
                For Each c As DataColumn In dtRef.Columns
                    If r(c).ToString <> LignesCtrl(sCle)(c.ColumnName).ToString Then sLignes.Add(r(ChampTitre).ToString & " (" & sCle & ") : " & c.ColumnName & " " & r(c).ToString & " → " & LignesCtrl(sCle)(c.ColumnName).ToString)
                Next
                LignesCtrl.Remove(sCle)
            End If
        Next
        For Each r As DataRow In LignesCtrl.Values
            sLignes.Add(r(ChampTitre).ToString & " (" & r(ChampCle).ToString & ") : absente de la table de ref")
        Next
        If sLignes.Count > 0 Then sResult = String.Join(vbCrLf, sLignes)

        Return sResult
    End Function

    ''' <summary>
    ''' Ajoute un Index sur la Table ADO choisie
    ''' </summary>
    ''' <param name="ADOcn">COnnexion de la table à modifier</param>
    ''' <param name="pTable">Table/Requete à indexer</param>
    ''' <param name="pChamps">Liste des champs devant composer l'Index (sous forme de CSV)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddIndex_Access(ByRef ADOcn As ADODB.Connection, pTable As String, pNomIndex As String, pChamps As String, Optional UseMultiThread As Boolean = False) As Boolean
        Dim SQL As String
        ' Static keeps the last async result across calls, so this method has at most one CREATE
        ' INDEX of its own in the background. A call made while it is still running executes on
        ' the caller thread. Background failures never reach this Catch.
        Static i As IAsyncResult

        Try
            ' pChamps is inserted as given, for example "[A], [B]".
            SQL = "CREATE INDEX [" & pNomIndex & "] ON [" & pTable & "] (" & pChamps & ")"
            If UseMultiThread Then
                If i Is Nothing Then
                    i = Background_Execute.BeginInvoke(ADOcn, SQL, Nothing, Nothing)
                Else
                    If i.IsCompleted Then
                        i = Background_Execute.BeginInvoke(ADOcn, SQL, Nothing, Nothing)
                    Else
                        ADOcn.Execute(SQL)
                    End If
                End If
            Else
                ADOcn.Execute(SQL)
            End If
            Return True
        Catch ex As Exception
            LastErrorNum = Err.Number
            LastErrorString = Err.Description
            LastErrorSource = Err.Source
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Supprime tous les Index de la Table ADO choisie
    ''' </summary>
    ''' <param name="pADOcn">COnnexion de la table à modifier</param>
    ''' <param name="pTable">Table à déindexer</param>
    ''' <returns></returns>    
    ''' <remarks></remarks>
    Public Shared Function DropAllIndexes_Access(ByRef pADOcn As ADODB.Connection, pTable As String, Optional UseMultiThread As Boolean = False) As Boolean
        Dim ADOX As New ADOX.Catalog

        Dim idx As ADOX.Index
        Dim st As String
        st = pTable
        ' Same stripping and uppercasing as TableExists, so "[T]" and "T" name the same table.
        If st.StartsWith("[") OrElse st.StartsWith("""") Then st = st.Substring(1)
        If st.EndsWith("]") OrElse st.EndsWith("""") Then st = st.Substring(0, st.Length - 1)
        st = st.ToUpper()

        ADOX.ActiveConnection = pADOcn
        For Each idx In ADOX.Tables(st).Indexes
            pADOcn.Execute("DROP INDEX [" & idx.Name & "] ON [" & st & "]")
        Next

    End Function

    ''' <summary>
    ''' Créé ou vide les tables de la Database à partir du DataSet passé en paramètre.
    ''' </summary>
    ''' <param name="pDS">DataSet à charger dans la DB.</param>
    ''' <param name="pADOcn">Connexion ADO à la base de données source.</param>
    ''' <param name="pDeleteBefore">Vider préalablement la table (si elle existes).</param>
    ''' <remarks></remarks>
    Public Shared Sub DataSetToDB(pDS As DataSet, pADOcn As ADODB.Connection, Optional pDeleteBefore As Boolean = False, Optional pPrgBarGlobal As ProgressBar = Nothing, Optional pPrgBarEtape As ProgressBar = Nothing)
        Dim NbEnreg As Long
        Dim i As Integer

        ' Without a step bar, the global bar counts rows across all tables and each table advances
        ' it without resetting. Example: tables of 100 and 50 rows give a maximum of 150. With a
        ' step bar, the global maximum is the table count and each table resets the step bar.
        If pPrgBarGlobal IsNot Nothing Then
            pPrgBarGlobal.Value = 0
            If pPrgBarEtape Is Nothing Then
                'Incrémentation par ligne de données
                NbEnreg = 0
                For i = 0 To pDS.Tables.Count - 1
                    NbEnreg = NbEnreg + pDS.Tables(i).Rows.Count
                Next
                pPrgBarGlobal.Maximum = NbEnreg
            Else
                'Incrémentation par Table
                pPrgBarGlobal.Maximum = pDS.Tables.Count
            End If
        End If

        For i = 0 To pDS.Tables.Count - 1
            If pPrgBarEtape Is Nothing Then
                ' Each table is written to the destination table named after its TableName.
                DataTableToDB(pDS.Tables(i), pADOcn, pDeleteBefore, , , , , pPrgBarGlobal, False)
            Else
                DataTableToDB(pDS.Tables(i), pADOcn, pDeleteBefore, , , , , pPrgBarEtape, True)
                If pPrgBarGlobal IsNot Nothing Then pPrgBarGlobal.Value += 1
            End If
        Next
    End Sub


    ''' <summary>
    ''' Retourne le code de création d'une table à partir d'un DataTable
    ''' </summary>
    ''' <param name="pDT">DataTable Source</param>
    ''' <param name="pTableName">Nom de la table à créer (Si non renseigné, le nom de la table du DataTable est utilisé)</param>
    ''' <remarks></remarks>
    Public Shared Function BuildCreateTableSQLFromDataTable(ByVal pDT As DataTable, Optional pTableName As String = "", Optional pAccessCompatible As Boolean = False) As String
        'Retourne le code de création de table à partir d'un DataTable
        Dim sResult, sTypeCol As String
        ' Example: table T with an auto-increment, non-null Int32 Id and a String Name of
        ' MaxLength 50 gives, spacing simplified, "CREATE TABLE [T] ( [Id] int IDENTITY(1,1) NOT
        ' NULL, [Name] nvarchar(50) )". The trailing comma is removed after the loop.
        Dim sTableName As String = pDT.TableName
        If pTableName <> "" Then sTableName = pTableName

        'Base de la création MSSQL
        sResult = Convert.ToString("CREATE TABLE [") & sTableName & "] ("

        'Gestion des colonnes
        For i As Integer = 0 To pDT.Columns.Count - 1
            sResult = sResult & vbLf & " [" & pDT.Columns(i).ColumnName & "] "

            'Détermination du type de la colonne du DataTable
            sTypeCol = pDT.Columns(i).DataType.ToString
            ' Matched on the full type name. Any other type, such as Boolean or Double, throws.
            Select Case sTypeCol
                Case "System.Int32"
                    sResult = sResult & " int "
                Case "System.Int64"
                    sResult = sResult & " bigint "
                Case "System.Int16"
                    sResult = sResult & " smallint"
                Case "System.Byte"
                    sResult = sResult & " tinyint"
                Case "System.Decimal"
                    If pAccessCompatible Then
                        sResult = sResult & " numeric "
                    Else
                        sResult = sResult & " decimal "
                    End If
                Case "System.DateTime"
                    sResult = sResult & " datetime "
                Case "System.String"
                    If pAccessCompatible Then
                        ' MaxLength -1 means unlimited: varchar(255) in Access mode, nvarchar(max)
                        ' otherwise.
                        sResult = sResult & String.Format(" varchar({0}) ", If(pDT.Columns(i).MaxLength = -1, "255", pDT.Columns(i).MaxLength.ToString))
                    Else
                        sResult = sResult & String.Format(" nvarchar({0}) ", If(pDT.Columns(i).MaxLength = -1, "max", pDT.Columns(i).MaxLength.ToString))
                    End If
                Case Else
                    Throw New Exception("BuildCreateTableSQLFromDataTable : colonne de type '" & sTypeCol & "' non supportée.")
            End Select

            'Gestion des propriétés AutoNum
            If pDT.Columns(i).AutoIncrement Then
                sResult = sResult & " IDENTITY(" & pDT.Columns(i).AutoIncrementSeed.ToString & "," & pDT.Columns(i).AutoIncrementStep.ToString & ") "
            End If

            'Gestion de la propriété non null des colonnes
            If Not pDT.Columns(i).AllowDBNull Then
                sResult = sResult & " NOT NULL "
            End If

            sResult = sResult & ","
        Next

        'Fin de la requete ==> Enlever la dernière virgule et terminer la requete par une )
        sResult = sResult.Substring(0, sResult.Length - 1) & vbLf & ")"

        'fin de la gestion de la table
        Return sResult
    End Function


    ''' <summary>
    ''' A single flag for the whole process, shared by concurrent DataTableToDB calls.
    ''' </summary>
    Private Shared _DataTableToDB_IsRunning As Boolean = False
    ''' <summary>
    ''' Retourne un indicateur permetant de savoir si la routine DataTableToDB est entrain de s'exécuter
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DataTableToDB_IsRunning As Boolean
        Get
            Return _DataTableToDB_IsRunning
        End Get
    End Property
    ''' <summary>
    ''' Keeps the value set by the last run until the next run changes it.
    ''' </summary>
    Private Shared _DataTableToDB_StopAllowed As Boolean = True
    Private Shared _DataTableToDB_StopAsked As Boolean = False
    ''' <summary>
    ''' Indique si il est possible ou non d'arreter la procedure DataTableToDB
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DataTableToDB_StopAllowed As Boolean
        Get
            Return _DataTableToDB_StopAllowed
        End Get
    End Property
    ''' <summary>
    ''' Demande l'arret de la procedure DataTableToDB
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DataTableToDB_AskToStop() As Boolean
        ' The request is recorded only when stopping is allowed. The return value tells whether it
        ' was accepted.
        If DataTableToDB_StopAllowed Then
            _DataTableToDB_StopAsked = True
        Else
            _DataTableToDB_StopAsked = False
        End If


        Return _DataTableToDB_StopAsked
    End Function
    ''' <summary>
    ''' Set by the row loop when it sees a request: "Ok" when it stopped, "Impossible actuellement"
    ''' when it could not.
    ''' </summary>
    Public Shared DataTableToDB_ResultOfStopRequest As String = ""

    ''' <summary>
    ''' Créé ou vide les tables de la Database à partir du DataTable passé en paramètre.
    ''' </summary>
    ''' <param name="pDT">DataTable à charger dans la DB.</param>
    ''' <param name="pADOcn">Connexion ADO à la base de données source.</param>
    ''' <param name="pDeleteBefore">Vider préalablement la table (si elle existes).</param>
    ''' <param name="pDeleteBeforeByRow">Supprimer par lot de ligne avant d'insérer les données (si présent, la clé pKeyFieldForDeleteByRowOrUpdate doit-être renseignée).</param>
    ''' <param name="pKeyFieldForDeleteByRowOrUpdate">Liste des champs composant la clé de la table (Utilisée pour la supression et update par ligne)</param>
    ''' <param name="pParentTable">Table parente de la table à exporter, Supprimer par lot viens supprimer les données avant d'insérer les données filles(si présent, la clé pKeyFieldForDeleteByRowOrUpdate doit-être renseignée).</param>
    ''' <param name="pParentTableKeys">Si pParentTable est utilisé, ici la liste des clés de la table parente(Peut-être différente de la table fille)</param>
    ''' <param name="pPrgBar">Barre de progression à rafraichir lors du transfert de données.</param>
    ''' <param name="pInitPrgBar">Indique si l'initialisation de la barre de progression doit-être effectuée</param>
    ''' <remarks></remarks>
    Public Shared Sub DataTableToDB(ByRef pDT As DataTable, pADOcn As ADODB.Connection, Optional pDeleteBefore As Boolean = False, Optional pDeleteBeforeByRow As Boolean = False, Optional pKeyFieldForDeleteByRowOrUpdate As String = "", Optional pParentTable As DataTable = Nothing, Optional pParentTableKeys As String = "", Optional pPrgBar As ProgressBar = Nothing, Optional pInitPrgBar As Boolean = True, Optional pUseTransaction As Boolean = False, Optional pUseUpdate As Boolean = False)

        ' Every exit path clears this flag: the normal end, an accepted stop request, and the
        ' Catch.
        _DataTableToDB_IsRunning = True

        Dim ColChamps As Microsoft.VisualBasic.Collection
        Dim CountColonneRow As Integer
        Dim DeleteByRow As Boolean
        Dim ColTable As DataTable
        Dim AllKey As Boolean
        Dim ValuesParentFilter As Hashtable
        Dim memoExecute As String
        Dim RowsCount As Integer
        Dim bRowExists As Boolean
        Dim CHP As String
        Dim ColParentTable(), ValueParentTable() As String
        Dim IsProgressBarePresent As Boolean
        Dim NbEnreg As Long
        Dim RowCol As System.Data.DataRowCollection
        Dim DeleteBoucle, DeletePrefix As String
        Dim ColWhere(), ColOrder(), ValueWhere() As String
        Dim InsertPrefix, ColValueofInsertSql, UpdateBoucle, UpdatePrefix, FilterStringRow, FilterParentTableRow As String
        Dim sbInsert As System.Text.StringBuilder
        Dim TName As String
        Dim Tb As ADODB.Recordset
        Dim sQuote, ValueParentFilter As String
        Dim ParentTableColNb, KeyColNb, SelectCount, countParentRows As Integer
        Dim sSelectFilter, sValueOrder, sDate As String

        Tb = New ADODB.Recordset

        InsertPrefix = ""
        ColValueofInsertSql = ""
        DeletePrefix = ""
        ColOrder = {}
        ValueWhere = {}
        ColWhere = {}
        DeleteBoucle = ""
        memoExecute = ""

        'Si Suppression par ligne, forcage Delete/Insert
        If pDeleteBeforeByRow AndAlso pKeyFieldForDeleteByRowOrUpdate <> "" Then
            DeleteByRow = True
        End If

        IsProgressBarePresent = Not (pPrgBar Is Nothing)
        NbEnreg = 0
        ColChamps = New Microsoft.VisualBasic.Collection
        AllKey = (pKeyFieldForDeleteByRowOrUpdate <> "")
        ColTable = Nothing
        UpdatePrefix = ""
        UpdateBoucle = ""
        FilterStringRow = ""
        ColParentTable = Nothing
        Dim bParentTableFilled As Boolean = Not (pParentTable Is Nothing)
        FilterParentTableRow = ""
        ValueParentTable = Nothing
        ValuesParentFilter = Nothing
        Try

            'Gestion des erreurs d'utilisation
            memoExecute = "Avant accès table"
            ' Allowed combinations: pUseUpdate excludes pDeleteBeforeByRow and pParentTable.
            ' pDeleteBeforeByRow and pUseUpdate both need a key list. pParentTable excludes both
            ' delete modes and needs pParentTableKeys.
            If pDeleteBeforeByRow Then
                If pUseUpdate Then
                    Throw New Exception("DataTableToDB: impossible d'utiliser les paramètres pDeleteBeforeByRow et pUseUpdate simultanément")
                End If
            End If
            If pKeyFieldForDeleteByRowOrUpdate = "" Then
                If pDeleteBeforeByRow Then
                    Throw New Exception("DataTableToDB: Aucune clée n'a été transmise (pKeyFieldForDeleteByRowOrUpdate) pour pouvoir utiliser pDeleteBeforeByRow")
                End If
            End If
            If pKeyFieldForDeleteByRowOrUpdate = "" Then
                If pUseUpdate Then
                    Throw New Exception("DataTableToDB: Aucune clée n'a été transmise (pKeyFieldForDeleteByRowOrUpdate) pour pouvoir utiliser les requête d'update")
                End If
            End If
            If bParentTableFilled Then
                If pUseUpdate Then
                    Throw New Exception("DataTableToDB: Impossible d'utiliser les paramètres pParentTable et pUseUpdate simultanément")
                End If
            End If
            If bParentTableFilled Then
                If pDeleteBefore Then
                    Throw New Exception("DataTableToDB: Impossible d'utiliser les paramètres pParentTable et pDeleteBefore simultanément")
                End If
            End If
            If bParentTableFilled Then
                If pDeleteBeforeByRow Then
                    Throw New Exception("DataTableToDB: Impossible d'utiliser les paramètres pParentTable et pDeleteBefore simultanément")
                End If
            End If
            If bParentTableFilled AndAlso pParentTableKeys = "" Then
                Throw New Exception("DataTableToDB: Aucune clée n'a été transmise (pParentTableKeys) pour pouvoir utiliser pParentTable")
            End If

            ' The destination table is named after pDT.TableName, in brackets.
            TName = pDT.TableName

            If pUseTransaction Then
                memoExecute = "START TRANSACTION"
                ' This is a T-SQL BEGIN TRANSACTION statement, not ADO BeginTrans. The normal path
                ' sends COMMIT TRANSACTION and the Catch sends ROLLBACK TRANSACTION.
                pADOcn.Execute("BEGIN TRANSACTION")
            End If

            'Si requete d'Update
            If pUseUpdate Then
                'On récupère les clés déjà présentes dans la table
                memoExecute = "SELECT KEYS FOR UPDATE"
                ' The existing keys are read once into memory and never refreshed. Two rows of pDT
                ' with the same key, both absent from the table, are therefore both sent as
                ' INSERT.
                ColTable = QueryToDataTable(pADOcn, "SELECT " & pKeyFieldForDeleteByRowOrUpdate & " FROM [" & TName & "]")
            Else
                'Si demande de suppression des données avant import
                memoExecute = "DELETE"
                ' This is a single-line If: the DELETE and StopAllowed = False both belong to
                ' Then, and only the assignment after Else runs otherwise. Once the whole table
                ' has been emptied, stop requests are refused for the rest of the run, so a run
                ' that emptied the table is not stopped halfway by a request.
                If pDeleteBefore Then pADOcn.Execute("DELETE FROM [" & TName & "]") : _DataTableToDB_StopAllowed = False Else _DataTableToDB_StopAllowed = True
            End If

            memoExecute = "Recup colonnage"
            ' WHERE 1=2 returns the column metadata without any rows. Only columns present both in
            ' the destination and in pDT are written, in destination order. Extra DataTable
            ' columns are ignored.
            Tb.Open("SELECT * FROM [" & TName & "] WHERE 1=2", pADOcn)
            For i As Integer = 0 To Tb.Fields.Count - 1
                CHP = Tb.Fields(i).Name
                Try
                    If pDT.Columns.Contains(CHP) Then ColChamps.Add(CHP)
                Catch ex As Exception

                End Try
            Next
            memoExecute = "Construction base INSERT"
            'Création du préfix de requete d'insert
            sbInsert = New System.Text.StringBuilder
            sbInsert.Append("INSERT INTO [")
            sbInsert.Append(TName)
            sbInsert.Append("] (")
            For i As Integer = 1 To ColChamps.Count
                sbInsert.Append("[")
                sbInsert.Append(ColChamps(i))
                sbInsert.Append("], ")
            Next
            InsertPrefix = sbInsert.ToString
            InsertPrefix = Strings.Left(InsertPrefix, Len(InsertPrefix) - 2) 'On retire la dernière ","
            InsertPrefix = InsertPrefix & ") VALUES ("

            memoExecute = "Construction base UPDATE/DELETE"

            'Si Update, suppression par ligne ou table parente : on construit les requetes  
            If (DeleteByRow OrElse pUseUpdate OrElse bParentTableFilled) Then
                'Préparation des requete d'Update et Delete
                UpdatePrefix = "UPDATE [" & TName & "] SET "
                DeletePrefix = "DELETE FROM [" & TName & "] WHERE 1=1 "
                'Détermine les champs de la clé dans la table d'origine
                ColOrder = pKeyFieldForDeleteByRowOrUpdate.Split(","c)
                ValueWhere = pKeyFieldForDeleteByRowOrUpdate.Split(","c)
                ColWhere = pKeyFieldForDeleteByRowOrUpdate.Split(","c)
                'Découpage des clés pour chaque champ de la clé et création du champ d'ajout
                For ColBoucle As Integer = 0 To ColOrder.Length - 1
                    CHP = ColOrder(ColBoucle).Trim
                    'On mémorise le nom du champ
                    ColWhere(ColBoucle) = CHP
                    ColOrder(ColBoucle) = " AND [" & CHP & "]="
                    'Pour la clé, on interroge la table ADO
                    Select Case Tb.Fields(CHP).Type
                        Case ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adLongVarChar, ADODB.DataTypeEnum.adLongVarWChar, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adWChar, ADODB.DataTypeEnum.adArray, ADODB.DataTypeEnum.adBSTR, ADODB.DataTypeEnum.adDBTimeStamp, ADODB.DataTypeEnum.adLongVarBinary, ADODB.DataTypeEnum.adPropVariant, ADODB.DataTypeEnum.adVarBinary, ADODB.DataTypeEnum.adVariant, ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTime
                            ColOrder(ColBoucle) = ColOrder(ColBoucle) & "'"
                            ValueWhere(ColBoucle) = "'"
                        Case Else
                            ValueWhere(ColBoucle) = ""
                    End Select
                Next
            End If

            'Si table parente, la requete sera toujours du type Delete mais on en crée qu'une seule par enregistrement parent.
            If bParentTableFilled Then
                memoExecute = "Construction base UPDATE/DELETE avec table parente"
                'Détermine les champs de la clé dans la table parente
                ColParentTable = pParentTableKeys.Split(","c)
                ParentTableColNb = ColParentTable.Length
                ValueParentTable = New String(ParentTableColNb) {}
                For ColBoucle As Integer = 0 To ParentTableColNb - 1
                    ' Parent key quoting follows the DataTable column type, String or Char. Child
                    ' key quoting follows the destination column type.
                    If pParentTable.Columns(ColParentTable(ColBoucle)).DataType Is GetType(String) OrElse pParentTable.Columns(ColParentTable(ColBoucle)).DataType Is GetType(Char) Then
                        ValueParentTable(ColBoucle) = "'"
                    Else
                        ValueParentTable(ColBoucle) = ""
                    End If
                Next

                'Contient les filtres parents déjà traités
                ValuesParentFilter = New System.Collections.Hashtable()
            End If
            RowCol = pDT.Rows
            RowsCount = RowCol.Count

            If IsProgressBarePresent Then
                If pInitPrgBar Then
                    pPrgBar.Value = 0
                    pPrgBar.Maximum = RowsCount
                End If
                ' NbEnreg caps the increments at the bar maximum, because setting
                ' ProgressBar.Value above Maximum throws. With a shared bar (pInitPrgBar False),
                ' the maximum is the caller's total.
                NbEnreg = pPrgBar.Maximum
            End If

            LastErrorString = ""
            ' Resets the shared status so that a Running or Failed value left by an earlier run
            ' does not stall or abort the first row.
            Background_Execute_Return = enBackground_Execute_Return.Ok

            CountColonneRow = ColChamps.Count
            bRowExists = False

            memoExecute = "Construction requêtes pour premier enregistrement"
            For RowLoop As Integer = 0 To RowsCount - 1
                'Si le stop est demandé
                If _DataTableToDB_StopAsked = True Then
                    If DataTableToDB_StopAllowed Then
                        'Si possible d'arreter : on arrete
                        ' The pending background statement ends first, then the recordset is
                        ' closed and the transaction rolled back, as a failed run does.
                        Do While Background_Execute_Return = enBackground_Execute_Return.Running
                            System.Windows.Forms.Application.DoEvents()
                        Loop
                        Tb.Close()
                        If pUseTransaction Then pADOcn.Execute("ROLLBACK TRANSACTION")
                        DataTableToDB_ResultOfStopRequest = "Ok"
                        _DataTableToDB_IsRunning = False
                        _DataTableToDB_StopAsked = False
                        Return
                    Else
                        'Demande impossible
                        DataTableToDB_ResultOfStopRequest = "Impossible actuellement"
                    End If
                End If

                sSelectFilter = ""

                'Construction du where du Delete/Update par ligne
                If DeleteByRow OrElse pUseUpdate Then
                    DeleteBoucle = DeletePrefix
                    UpdateBoucle = UpdatePrefix
                    KeyColNb = ColOrder.Length
                    FilterStringRow = ""
                    sSelectFilter = ""

                    For ColBoucle As Integer = 0 To KeyColNb - 1
                        sValueOrder = ""
                        If RowCol(RowLoop)(ColWhere(ColBoucle)).GetType().ToString() = GetType(DateTime).ToString() Then
                            Try
                                sDate = "Format('" & Objets.Date2StrFr(CDate(RowCol(RowLoop)(ColWhere(ColBoucle)))) & "', 'dd/mm/yyyy')"
                                If sDate <> "" Then
                                    sValueOrder = sDate
                                Else
                                    sValueOrder = "NULL"
                                End If
                            Catch ex As Exception
                                sValueOrder = "NULL"
                            End Try

                            ' For a date key, the ColOrder entry ends with an opening quote. It is
                            ' removed here because the value is a Format(...) call, not a literal.
                            sValueOrder = ColOrder(ColBoucle).Replace("'", "") & sValueOrder
                        Else
                            sValueOrder = ColOrder(ColBoucle) & Objets.StrClean(RowCol(RowLoop)(ColWhere(ColBoucle)).ToString, False) & ValueWhere(ColBoucle)
                        End If

                        FilterStringRow = FilterStringRow & sValueOrder
                        ' sSelectFilter feeds DataTable.Select on the in-memory key table, so it
                        ' keeps the plain quoted form even for date keys.
                        sSelectFilter = sSelectFilter & ColOrder(ColBoucle) & Objets.StrClean(RowCol(RowLoop)(ColWhere(ColBoucle)).ToString, False) & ValueWhere(ColBoucle)
                    Next

                    'Suppression par ligne
                    If DeleteByRow Then
                        DeleteBoucle = DeleteBoucle & FilterStringRow
                        pADOcn.Execute(DeleteBoucle)
                    End If
                End If

                'Si mode Update : on regarde si la ligne existe
                If pUseUpdate Then
                    ' The "1=1 " prefix lets the key filter start with " AND". With more than one
                    ' existing match, those rows are deleted and the row is inserted. With exactly
                    ' one match the row is updated, and with none it is inserted.
                    SelectCount = ColTable.Select("1=1 " & sSelectFilter).Length
                    If SelectCount > 1 Then
                        DeleteBoucle = DeleteBoucle & FilterStringRow
                        pADOcn.Execute(DeleteBoucle)
                        bRowExists = False
                    Else
                        bRowExists = SelectCount > 0
                    End If
                End If

                If bParentTableFilled Then
                    countParentRows = ColParentTable.Length
                    FilterStringRow = ""
                    FilterParentTableRow = ""
                    For col As Integer = 0 To countParentRows - 1
                        ' Parent values are read from the child row through the child key names,
                        ' matched by position. pKeyFieldForDeleteByRowOrUpdate must therefore list
                        ' the child columns in the same order as pParentTableKeys and contain at
                        ' least as many.
                        ValueParentFilter = Objets.StrClean(RowCol(RowLoop)(ColWhere(col)).ToString, False)
                        sQuote = ValueParentTable(col)

                        If col <> 0 Then FilterParentTableRow = FilterParentTableRow & " AND "
                        FilterParentTableRow = FilterParentTableRow & "[" & ColParentTable(col) & "]=" & sQuote & ValueParentFilter & sQuote
                        FilterStringRow = FilterStringRow & ColOrder(col) & ValueParentFilter & ValueWhere(col)
                    Next
                    ' One DELETE is sent per distinct parent key, remembered by its filter text,
                    ' and only when pParentTable holds that key. Example: child rows with order 7,
                    ' 7 and 8, and a parent table holding only 7, give one DELETE for 7 before its
                    ' first row and none for 8.
                    If pParentTable.Select(FilterParentTableRow).Length > 0 AndAlso Not ValuesParentFilter.ContainsKey(FilterStringRow) Then
                        'Suppression des données dans la base qui ont la clé de la table parent.
                        pADOcn.Execute("DELETE FROM [" & TName & "] WHERE 1=1 " & FilterStringRow)

                        ValuesParentFilter.Add(FilterStringRow, "")
                    End If
                End If

                'Construction des valeurs
                sbInsert = New System.Text.StringBuilder
                ' When the row exists, each value is prefixed with "[col]=" to build the SET list.
                ' Otherwise the same loop builds the VALUES list. bRowExists only changes in
                ' update mode.
                For i As Integer = 1 To CountColonneRow
                    CHP = CStr(ColChamps(i))
                    If bRowExists Then sbInsert.Append("[" & CHP & "]=")

                    Select Case Tb.Fields(CHP).Type
                        ' DBNull.ToString returns an empty string, so NULL text values are written
                        ' as ''.
                        Case ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adLongVarChar, ADODB.DataTypeEnum.adLongVarWChar, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adWChar, ADODB.DataTypeEnum.adArray, ADODB.DataTypeEnum.adBSTR, ADODB.DataTypeEnum.adDBTimeStamp, ADODB.DataTypeEnum.adLongVarBinary, ADODB.DataTypeEnum.adPropVariant, ADODB.DataTypeEnum.adVarBinary, ADODB.DataTypeEnum.adVariant
                            Try
                                sbInsert.Append("'")
                                sbInsert.Append(Objets.StrClean(If(TypeOf RowCol(RowLoop)(CHP) Is Date, CDate(RowCol(RowLoop)(CHP)).ToString("s"), RowCol(RowLoop)(CHP).ToString), False))
                                sbInsert.Append("',")
                            Catch ex As Exception
                                sbInsert.Append("',")
                            End Try

                        Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTime
                            Try
                                ' The destination must accept a Format(text, pattern) call inside
                                ' a value list. A NULL date makes CDate throw and is written as
                                ' NULL.
                                sDate = "Format('" & Objets.Date2StrFr(CDate(RowCol(RowLoop)(CHP))) & "', 'dd/mm/yyyy')"
                                If sDate <> "" Then
                                    sbInsert.Append(sDate)
                                    sbInsert.Append(",")
                                Else
                                    sbInsert.Append("NULL,")
                                End If
                            Catch ex As Exception
                                sbInsert.Append("NULL,")
                            End Try

                        Case Else
                            'Champ de type numérique (non délimité)
                            Try
                                sbInsert.Append(Objets.ValClean(RowCol(RowLoop)(CHP).ToString, False, True, True))
                                sbInsert.Append(",")
                            Catch ex As Exception
                                sbInsert.Append(",")
                            End Try
                    End Select
                Next
                ColValueofInsertSql = sbInsert.ToString
                ColValueofInsertSql = Strings.Left(ColValueofInsertSql, Len(ColValueofInsertSql) - 1)

                If bRowExists Then
                    memoExecute = UpdateBoucle & ColValueofInsertSql & " WHERE 1=1 " & FilterStringRow
                Else
                    memoExecute = InsertPrefix & ColValueofInsertSql & ") ;"
                End If

                'Attente de la fin de la requête précédente
                Do While Background_Execute_Return = enBackground_Execute_Return.Running
                    System.Windows.Forms.Application.DoEvents()
                Loop
                If Background_Execute_Return = enBackground_Execute_Return.Failed Then
                    Throw New Exception(LastErrorString & vbCrLf & "LastInsert : " & memoExecute & vbCrLf & LastErrorSource)
                End If

                ' The statement runs on a thread-pool thread over the same connection.
                ' Proc_Background_Execute serializes it with every other background statement
                ' through Background_Execute_Lock. Running dès l'envoi : les attentes attendent cette requête.
                Background_Execute_Return = enBackground_Execute_Return.Running
                Background_Execute.BeginInvoke(pADOcn, memoExecute, Nothing, Nothing)

                If IsProgressBarePresent AndAlso pPrgBar.Value < NbEnreg Then
                    pPrgBar.Value = pPrgBar.Value + 1
                    System.Windows.Forms.Application.DoEvents()
                End If
            Next

            ' Final wait, so the last statement has finished before the status check and the
            ' COMMIT.
            Do While Background_Execute_Return = enBackground_Execute_Return.Running
                System.Windows.Forms.Application.DoEvents()
            Loop

            If Background_Execute_Return = enBackground_Execute_Return.Failed Then Throw New Exception(ADOTools.LastErrorString & vbCrLf & "LastInsert : " & memoExecute) 'Dans ce cas, erreur d'Update/Insert

            Tb.Close()
            If Runtime.InteropServices.Marshal.IsComObject(Tb) Then Runtime.InteropServices.Marshal.ReleaseComObject(Tb)
            ' LastErrorString is shared by all callers. A background failure recorded since the
            ' reset before the row loop aborts this run even if another caller caused it.
            If LastErrorString <> "" Then Throw New Exception(ADOTools.LastErrorString & vbCrLf & "LastInsert : " & memoExecute) 'Dans ce cas, erreur d'Update/Insert
            If pUseTransaction Then
                memoExecute = "COMMIT TRANSACTION"
                pADOcn.Execute("COMMIT TRANSACTION")
            End If
            _DataTableToDB_IsRunning = False
        Catch ex As Exception
            _DataTableToDB_IsRunning = False
            If pUseTransaction Then
                Try
                    ' Rollback errors are swallowed so that the original exception is the one
                    ' rethrown.
                    pADOcn.Execute("ROLLBACK TRANSACTION")
                Catch ex1 As Exception
                End Try
            End If
            ' The original exception is kept as InnerException. memoExecute names the step or
            ' statement prepared last.
            Throw New Exception(ex.Message & vbCrLf & "LastInsert : " & memoExecute & vbCrLf & "StackTrace : " & ex.StackTrace, ex)
        End Try
    End Sub

    ''' <summary>
    ''' For convert datatable in sql insert queries.
    ''' Create the string of insert queries for insert the content of your datatable. If insert or update data, they create a sql script with comment.
    ''' </summary>
    ''' <param name="pDTsource">Datatable used like source for read the schema of table.</param>
    ''' <param name="pDTdest">Datatable used for write into DB. If null, use pDTsource</param>
    ''' <param name="pDeleteBefore">If true, create a new sql statement 'Delete from [table]' into the sql script and execute before insert.</param>
    ''' <param name="pDeleteBeforeByRow">If true, create a new sql statement 'Delete from [table] where [key]=' into the sql script and execute before update.</param>
    ''' <param name="pKeyFieldForDeleteByRowOrUpdate">If defined, it is key of table, used for delete line for the sql script.</param>
    ''' <param name="pNameSeparatorStart">Starting charactere for encode the name of database, table and columns. Only one caractere for simply escape use, but two for open and close (ex: [ and ]).</param>
    ''' <param name="pNameSeparatorEnd">Ending charactere for encode the name of database, table and columns. Only one caractere.</param>
    ''' <returns>List of sql insert, update or delete queries string.</returns>
    ''' <remarks></remarks>
    Public Shared Function DataTableToSQL(pDTsource As DataTable, Optional pDTdest As DataTable = Nothing, Optional pDeleteBefore As Boolean = False, Optional pDeleteBeforeByRow As Boolean = False, Optional pKeyFieldForDeleteByRowOrUpdate As String = "", Optional pNameSeparatorStart As String = "[", Optional pNameSeparatorEnd As String = "]", Optional pUseINSERTorIGNOREthenUPDATE As Boolean = False) As List(Of String)

        ' Only builds the statements and executes nothing. Order per row: optional DELETE, INSERT,
        ' then optional UPDATE.
        Dim ColSql As New List(Of String)
        Dim ColOrder_Prefix As String = pNameSeparatorStart
        Dim ColOrder_Suffix As String = pNameSeparatorEnd
        Dim sTableName As String = Nothing
        Dim RowCol As System.Data.DataRowCollection = Nothing
        Dim RowCount As Integer = 0
        Dim InsertPrefix As String = ""
        Dim InsertValues As String = ""
        Dim DeletePrefix As String = ""
        Dim ColOrder() As String = {}
        Dim ValueWhere() As String = {}
        Dim ColWhere() As String = {}
        Dim DeleteBoucle As String = ""
        Dim UpdatePrefix As String = ""
        Dim ColOrderUpdate() As String = {}
        Dim ValueWhereUpdate() As String = {}
        Dim ColWhereUpdate() As String = {}
        Dim UpdateWhere As String = ""
        Dim sb As Text.StringBuilder = Nothing
        Dim memoExecute As String = ""
        Dim DeleteByRow As Boolean = pDeleteBeforeByRow AndAlso Not String.IsNullOrEmpty(pKeyFieldForDeleteByRowOrUpdate) 'If DeleteByRow, you need a definition key
        Dim CHP As String = Nothing
        Dim ColColumnInsert As New List(Of String)
        Dim CurrentDT As DataTable
        Dim KeyColNb As Integer
        Dim sDate As String

        Try
            'Gestion des erreurs d'utilisation
            memoExecute = "Avant accès table"

            sTableName = pDTsource.TableName

            memoExecute = "DELETE"
            'Demande de suppression des données avant import
            If pDeleteBefore Then ColSql.Add("DELETE FROM " & ColOrder_Prefix & sTableName & ColOrder_Suffix)

            memoExecute = "Recup colonnage"
            CurrentDT = pDTsource
            ' Column types come from pDTdest when given, and values always from pDTsource rows.
            ' Only columns present in both are used.
            If pDTdest IsNot Nothing Then CurrentDT = pDTdest
            For i As Integer = 0 To CurrentDT.Columns.Count - 1
                CHP = CurrentDT.Columns(i).ColumnName
                Try
                    If pDTsource.Columns.Contains(CHP) Then ColColumnInsert.Add(CHP)
                Catch ex As Exception
                End Try
            Next

            'Création du préfix de requete d'insert
            sb = New System.Text.StringBuilder
            ' With this flag, each row gives an INSERT OR IGNORE followed by an UPDATE by key. A
            ' row that already exists ends up with the new values.
            If pUseINSERTorIGNOREthenUPDATE Then
                sb.Append("INSERT OR IGNORE INTO " & ColOrder_Prefix)
            Else
                sb.Append("INSERT INTO " & ColOrder_Prefix)
            End If
            sb.Append(sTableName)
            sb.Append(ColOrder_Suffix & " (")
            For i As Integer = 0 To ColColumnInsert.Count - 1
                sb.Append(ColOrder_Prefix)
                sb.Append(ColColumnInsert(i))
                sb.Append(ColOrder_Suffix & ", ")
            Next
            InsertPrefix = sb.ToString
            InsertPrefix = Strings.Left(InsertPrefix, InsertPrefix.Length - 2) 'On retire la dernière ","
            InsertPrefix = InsertPrefix & ") VALUES ("

            If DeleteByRow OrElse pUseINSERTorIGNOREthenUPDATE Then
                'Préparation des requete de Delete et d'Update
                DeletePrefix = "DELETE FROM " & ColOrder_Prefix & sTableName & ColOrder_Suffix & " WHERE 1=1 "
                UpdatePrefix = "UPDATE " & ColOrder_Prefix & sTableName & ColOrder_Suffix & " SET "
                'Détermine les champs de la clé
                ColOrder = pKeyFieldForDeleteByRowOrUpdate.Split(","c)
                ValueWhere = pKeyFieldForDeleteByRowOrUpdate.Split(","c)
                ColOrderUpdate = pKeyFieldForDeleteByRowOrUpdate.Split(","c)
                ValueWhereUpdate = pKeyFieldForDeleteByRowOrUpdate.Split(","c)
                ColWhere = pKeyFieldForDeleteByRowOrUpdate.Split(","c)
                ColWhereUpdate = pKeyFieldForDeleteByRowOrUpdate.Split(","c)
                'Découpage des clés pour chaque champ de la clé et création du champ d'ajout
                For ColBoucle As Integer = 0 To ColOrder.Length - 1
                    CHP = ColOrder(ColBoucle).Trim
                    'On mémorise le nom du champ
                    ColWhere(ColBoucle) = CHP
                    ColWhereUpdate(ColBoucle) = CHP
                    ColOrder(ColBoucle) = " AND " & ColOrder_Prefix & CHP & ColOrder_Suffix & "="
                    ColOrderUpdate(ColBoucle) = " AND " & ColOrder_Prefix & CHP & ColOrder_Suffix & "="
                    Select Case System.Type.GetTypeCode(CurrentDT.Columns(CHP).DataType)
                        Case TypeCode.Char, TypeCode.DateTime, TypeCode.String
                            ColOrder(ColBoucle) = ColOrder(ColBoucle) & "'"
                            ValueWhere(ColBoucle) = "'"
                            ColOrderUpdate(ColBoucle) = ColOrderUpdate(ColBoucle) & "'"
                            ValueWhereUpdate(ColBoucle) = "'"
                        Case Else
                            ValueWhere(ColBoucle) = " /*" & CurrentDT.Columns(CHP).DataType.ToString & "*/ "
                            ValueWhereUpdate(ColBoucle) = " /*" & CurrentDT.Columns(CHP).DataType.ToString & "*/ "
                    End Select
                Next
            End If

            RowCol = pDTsource.Rows
            RowCount = RowCol.Count
            LastErrorString = ""

            For RowLoop As Integer = 0 To RowCount - 1

                'Cas suppression par ligne
                If DeleteByRow AndAlso Not pUseINSERTorIGNOREthenUPDATE AndAlso Not String.IsNullOrEmpty(pKeyFieldForDeleteByRowOrUpdate) Then
                    DeleteBoucle = DeletePrefix
                    KeyColNb = ColOrder.Length
                    For ColBoucle As Integer = 0 To KeyColNb - 1
                        DeleteBoucle = DeleteBoucle & ColOrder(ColBoucle) & Objets.StrClean(RowCol(RowLoop)(ColWhere(ColBoucle)).ToString, False) & ValueWhere(ColBoucle)
                    Next
                    ColSql.Add(DeleteBoucle)
                End If

                'Cas de l'insert
                sb = New Text.StringBuilder
                For i As Integer = 0 To ColColumnInsert.Count - 1
                    CHP = ColColumnInsert(i)

                    Select Case System.Type.GetTypeCode(CurrentDT.Columns(CHP).DataType)
                        Case TypeCode.Char, TypeCode.String
                            Try
                                sb.Append("'")
                                sb.Append(Objets.StrClean(RowCol(RowLoop)(CHP).ToString, False))
                                sb.Append("',")
                            Catch ex As Exception
                                sb.Append("',")
                            End Try
                        Case TypeCode.DateTime
                            Try
                                sDate = Objets.Date2SQL(CDate(RowCol(RowLoop)(CHP)), False, False)
                                If Not String.IsNullOrEmpty(sDate) Then
                                    sb.Append("'")
                                    sb.Append(sDate)
                                    sb.Append("',")
                                Else
                                    sb.Append("NULL,")
                                End If
                            Catch ex As Exception
                                sb.Append("NULL,")
                            End Try
                        Case Else
                            'Champ de type numérique (non délimité)
                            Try
                                sb.Append(Objets.ValClean(RowCol(RowLoop)(CHP).ToString, False, True, True))
                                sb.Append(",")
                            Catch ex As Exception
                                sb.Append(",")
                            End Try
                    End Select
                Next

                InsertValues = sb.ToString
                InsertValues = Strings.Left(InsertValues, InsertValues.Length - 1)
                ' Only INSERT statements end with " ;".
                InsertValues = InsertValues & ") ;"

                memoExecute = InsertPrefix & InsertValues
                ColSql.Add(memoExecute)

                'Mise à jour si la ligne existait déjà
                If pUseINSERTorIGNOREthenUPDATE Then

                    sb = New Text.StringBuilder

                    For i As Integer = 0 To ColColumnInsert.Count - 1
                        CHP = ColColumnInsert(i)
                        sb.Append(ColOrder_Prefix)
                        sb.Append(ColColumnInsert(i))
                        sb.Append(ColOrder_Suffix & " = ")

                        Select Case System.Type.GetTypeCode(CurrentDT.Columns(CHP).DataType)
                            Case TypeCode.Char, TypeCode.String
                                Try
                                    sb.Append("'")
                                    sb.Append(Objets.StrClean(RowCol(RowLoop)(CHP).ToString, False))
                                    sb.Append("',")
                                Catch ex As Exception
                                    sb.Append("',")
                                End Try
                            Case TypeCode.DateTime
                                Try
                                    sDate = Objets.Date2SQL(CDate(RowCol(RowLoop)(CHP)), False, False)
                                    If Not String.IsNullOrEmpty(sDate) Then
                                        sb.Append("'")
                                        sb.Append(sDate)
                                        sb.Append("',")
                                    Else
                                        sb.Append("NULL,")
                                    End If
                                Catch ex As Exception
                                    sb.Append("NULL,")
                                End Try
                            Case Else
                                'Champ de type numérique (non délimité)
                                Try
                                    sb.Append(Objets.ValClean(RowCol(RowLoop)(CHP).ToString, False, True, True))
                                    sb.Append(",")
                                Catch ex As Exception
                                    sb.Append(",")
                                End Try
                        End Select
                    Next

                    UpdateWhere = UpdatePrefix & sb.ToString
                    UpdateWhere = UpdateWhere.Substring(0, UpdateWhere.Length - 1)
                    UpdateWhere = UpdateWhere & " WHERE 1=1 "
                    KeyColNb = ColOrderUpdate.Length
                    For ColBoucle As Integer = 0 To KeyColNb - 1
                        UpdateWhere = UpdateWhere & ColOrderUpdate(ColBoucle) & Objets.StrClean(RowCol(RowLoop)(ColWhereUpdate(ColBoucle)).ToString, False) & ValueWhereUpdate(ColBoucle)
                    Next
                    ColSql.Add(UpdateWhere)

                End If
            Next
            'fin de la gestion 
            If Not String.IsNullOrEmpty(LastErrorString) Then Throw New Exception(ADOTools.LastErrorString & vbCrLf & "LastInsert : " & memoExecute)

            Return ColSql
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & "LastInsert : " & memoExecute, ex)
        End Try
    End Function

    ''' <summary>
    ''' Retourne un DataTable à partir d'un RecordSet
    ''' </summary>
    ''' <param name="pTB">Le RecordSet source</param>
    ''' <param name="pTableName">Nom de la table</param>
    ''' <remarks></remarks>
    Public Shared Function RecordSetToDataTable(ByRef pTB As ADODB.Recordset, Optional pTableName As String = "") As DataTable
        Dim oCon As New System.Data.OleDb.OleDbDataAdapter
        Dim Result As DataTable
        Result = New DataTable
        If pTableName <> "" Then Result.TableName = pTableName
        If Runtime.InteropServices.Marshal.IsComObject(pTB) Then
            oCon.Fill(Result, pTB)
        Else ' recordset géré (hors COM, ex. Mono) : copie des lignes, type de colonne pris sur la première valeur non nulle
            Dim Lignes As New List(Of Object())
            Do While Not pTB.EOF
                Dim v(pTB.Fields.Count - 1) As Object
                For i As Integer = 0 To v.Length - 1 : v(i) = pTB.Fields(i).Value : Next
                Lignes.Add(v) : pTB.MoveNext()
            Loop
            For i As Integer = 0 To pTB.Fields.Count - 1
                Dim t As Type = GetType(String)
                For Each v As Object() In Lignes
                    If Not IsDBNull(v(i)) Then t = v(i).GetType : Exit For
                Next
                Result.Columns.Add(pTB.Fields(i).Name, t)
            Next
            For Each v As Object() In Lignes : Result.Rows.Add(v) : Next
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Retourne un DataTable à partir d'une Requete
    ''' </summary>
    ''' <param name="pReqSql">La Requete source</param>
    ''' <param name="pADOCn">Connexion ADO</param>
    ''' <param name="pTableName">Nom de la table retournée (optionnel)</param>
    ''' <remarks></remarks>
    Public Shared Function QueryToDataTable(pReqSql As String, pADOCn As ADODB.Connection, Optional pTableName As String = "") As DataTable
        Dim TB As ADODB.Recordset
        TB = New ADODB.Recordset()
        TB.Open(pReqSql, pADOCn)
        Return RecordSetToDataTable(TB, pTableName)
    End Function


    ''' <summary>
    ''' Retourne un DataTable à partir d'une Requete
    ''' </summary>
    ''' <param name="pReqSql">La Requete source</param>
    ''' <param name="pADOCn">Connexion ADO</param>
    ''' <param name="pTableName">Nom de la table retournée (optionnel)</param>
    ''' <remarks></remarks>
    Public Shared Function QueryToDataTableTimeout(pReqSql As String, pADOCn As ADODB.Connection, pTimeout As Integer, Optional pTableName As String = "") As DataTable
        Dim TB As ADODB.Recordset
        TB = New ADODB.Recordset()
        Dim timeoutOld As Integer = pADOCn.CommandTimeout
        ' CommandTimeout belongs to the connection, so it is changed only around the Open and then
        ' set back.
        pADOCn.CommandTimeout = pTimeout
        TB.Open(pReqSql, pADOCn)
        pADOCn.CommandTimeout = timeoutOld
        Return RecordSetToDataTable(TB, pTableName)
    End Function

    ''' <summary>
    ''' Retourne un DataTable à partir d'une Requete
    ''' </summary>
    ''' <param name="pReqSql">La Requete source</param>
    ''' <param name="pADOCn">Connexion ADO</param>
    ''' <param name="pTableName">Nom de la table retournée (optionnel)</param>
    ''' <remarks></remarks>
    Public Shared Function QueryToDataTable(pADOCn As ADODB.Connection, pReqSql As String, Optional pTableName As String = "") As DataTable
        Return QueryToDataTable(pReqSql, pADOCn, pTableName)
    End Function

    ''' <summary>
    ''' Exécute une procedure et retourne une valeur la colonne désignée par pColumnNameReturn
    ''' ATTENTION : cette procedure retourne le résultat spécifié par colum name de la PREMIERE ligne du retour (RecordSet) de la procédure
    ''' </summary>
    ''' <param name="pADOcn">Connexion sur la base.</param>
    ''' <param name="pProcedureName">Nom de la procédure.</param>
    ''' <param name="pParameters">Tableaux contenant les valeurs des paramètres à envoyer à la procédure (séquentiel).</param>
    ''' <param name="pColumnNameReturn">Nom de la colonne à retourner.</param>
    ''' <remarks></remarks>
    Public Shared Function ExecuteProcedureWithReturnValue(ByRef pADOcn As ADODB.Connection, pProcedureName As String, pParameters() As Object, pColumnNameReturn As String) As Object
        'Remarques
        'Passages de paramètres : https://msdn.microsoft.com/en-us/library/ms131548.aspx

        Dim ADOCmd As ADODB.Command
        Dim paramIdx As Integer
        Dim De As ADODB.Recordset

        ADOCmd = New ADODB.Command
        ADOCmd.CommandText = pProcedureName
        ADOCmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        ADOCmd.ActiveConnection = pADOcn
        ' Refresh asks the provider for the procedure's parameter list. For SQL Server, item 0 is
        ' the return value, so caller values start at index 1. Example: for a procedure taking @A
        ' and @B, {5, "x"} sets item 1 to 5 and item 2 to "x".
        ADOCmd.Parameters.Refresh()

        paramIdx = 1
        For Each param As Object In pParameters
            ADOCmd.Parameters.Item(paramIdx).Value = param
            paramIdx = paramIdx + 1
        Next

        De = ADOCmd.Execute()
        ' No row gives "". Otherwise the named column of the first row is returned.
        If De.EOF Then Return ""
        ExecuteProcedureWithReturnValue = De.Fields(pColumnNameReturn).Value

    End Function

#Region "Util"

    ''' <summary>
    ''' Converti une requete en fichier CSV
    ''' </summary>
    ''' <param name="pADOCn">Connexion à la base</param>
    ''' <param name="pReqSQL">Requete SQL</param>
    ''' <param name="pBaseFileName">Nom du fichier de base si non spécifié (sans extention)</param>
    ''' <param name="pSavePath">Emplacement de sauvegarde (Dossier sans "\" a la fin)</param>
    ''' <param name="pFileName">Permet de stocker le nom de fichier retourné</param>
    ''' <param name="pEncoding">Encoding du fichier</param>
    ''' <param name="pIncludeHeader">Ajouter ou non les entêtes dans le fichier</param>
    ''' <param name="pStringContainer">Utiliser ou non des guillemets pour les chaines de caractères</param>
    ''' <returns>Retourne le chemin complet du fichier créé</returns>
    ''' <remarks></remarks>
    Public Shared Function ReqToCSV(pADOCn As ADODB.Connection, pReqSQL As String, Optional pBaseFileName As String = "", Optional pSavePath As String = "C:\Temp", Optional pFileName As String = "", Optional pEncoding As Text.Encoding = Nothing, Optional pIncludeHeader As Boolean = True, Optional pStringContainer As Boolean = True) As String
        Dim dt As DataTable

        dt = ADOTools.QueryToDataTable(pReqSQL, pADOCn)
        ' An empty result throws rather than writing a file with only a header.
        If dt.Rows.Count = 0 Then Throw New Exception("Pas de résultat!")

        If System.IO.Directory.Exists(pSavePath) = False Then System.IO.Directory.CreateDirectory(pSavePath)

        Dim encoding As Text.Encoding
        Dim sFileFullPath As String = ""

        'Gestion du nom du fichier, s'il n'est pas fourni ou si l'extention est absente
        If pFileName = "" Then
            ' The generated name is <pBaseFileName>_yyyyMMddHHmm.csv inside pSavePath.
            sFileFullPath = pSavePath & "\" & pBaseFileName & "_" & Now.ToString("yyyyMMddHHmm") & ".csv"
        Else
            sFileFullPath = pFileName
            ' Any "." counts as an extension, even one in a folder name. A bare file name goes
            ' into pSavePath.
            If Not sFileFullPath.Contains(".") Then sFileFullPath = sFileFullPath & ".csv"
            If Not sFileFullPath.Contains("\") AndAlso Not sFileFullPath.Contains("/") Then sFileFullPath = pSavePath & "\" & sFileFullPath
        End If

        'Gestion de l'encodage
        encoding = System.Text.Encoding.Default
        ' Encoding.Default is the system ANSI code page on .NET Framework.
        If pEncoding IsNot Nothing Then encoding = pEncoding

        ' An existing file is overwritten.
        Using sw As New System.IO.StreamWriter(sFileFullPath, False, encoding)
            Objets.WriteDataTableInFile(dt, sw, ";", pIncludeHeader, pStringContainer)
        End Using
        Return sFileFullPath

    End Function

    ''' <summary>
    ''' Créé un fichier fichier à partir d'un Blob contenu dans une requete Sql. ATTENTION : le Blob doit être le premier champ retourné par la requete Sql.
    ''' </summary>
    ''' <param name="pCnx">DBConnection.</param>
    ''' <param name="pSQLRequest">Requete Sql devant générer un blob.</param>
    ''' <param name="pFileFullPath">Chemin complet du fichier à créer.</param>
    ''' <remarks></remarks>
    Public Shared Sub SqlBlob2File(pCnx As ADODB.Connection, pSQLRequest As String, pFileFullPath As String)
        Dim sStream As New ADODB.Stream

        sStream.Type = ADODB.StreamTypeEnum.adTypeBinary
        sStream.Open()

        Dim DTest As New ADODB.Recordset
        ' A static client cursor gives a real RecordCount. No row means no file is written. The
        ' first field must hold binary data.
        DTest.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        DTest.Open(pSQLRequest, pCnx, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

        If DTest.RecordCount > 0 Then
            sStream.Write(DTest.Fields(0).Value)
            sStream.SaveToFile(pFileFullPath, ADODB.SaveOptionsEnum.adSaveCreateOverWrite)
        End If

        sStream.Close()
        DTest.Close()
        sStream = Nothing
        DTest = Nothing
    End Sub

    ''' <summary>
    ''' Exécute le script Sql contenu dans le fichier
    ''' </summary>
    ''' <param name="pCnx">DBConnection.</param>
    ''' <param name="pFichierScript">Fichier contenant le script.</param>
    ''' <remarks></remarks>
    Public Shared Sub SqlExecuteScript(pCnx As ADODB.Connection, pFichierScript As String, Optional pIgnoreErreurs As Boolean = False)
        Dim sLine As String
        Dim sbScriptEnCours As System.Text.StringBuilder
        Dim srScript As System.IO.StreamReader = Nothing
        sbScriptEnCours = Nothing
        sLine = ""

        'Découpage du script par blocs séparés par GO
        srScript = New System.IO.StreamReader(pFichierScript)
        sLine = srScript.ReadLine()
        While (Not sLine Is Nothing)
            sbScriptEnCours = New System.Text.StringBuilder

            ' GO separates batches only when it is alone on its line, in any case. "GO 5" or "GO
            ' -- x" stays part of the batch.
            Do While Not sLine Is Nothing AndAlso sLine.Trim.ToUpper <> "GO"
                sbScriptEnCours.Append(vbCrLf & sLine)
                sLine = srScript.ReadLine()
            Loop

            'Exécution de la commande Sql correspondante au premier script trouvé.
            Try
                pCnx.Execute(sbScriptEnCours.ToString)
            Catch ex As Exception
                ' With pIgnoreErreurs, a failed batch is skipped and the next batch runs.
                If pIgnoreErreurs = False Then Throw
            End Try


            If Not sLine Is Nothing Then sLine = srScript.ReadLine()

        End While
        If Not srScript Is Nothing Then srScript.Close()

    End Sub

    ''' <summary>
    ''' Charge les types de serveur utilisables dans une ComboBox.
    ''' </summary>
    ''' <param name="pComboBox">ComboBox.</param>
    ''' <remarks></remarks>
    Public Shared Sub CBLoadServerType(pComboBox As ComboBox)
        Dim ServerType As en_DataServerTypes

        For Each ServerType In [Enum].GetValues(GetType(en_DataServerTypes))
            pComboBox.Items.Add(ServerType.ToString)
        Next
    End Sub

    ''' <summary>
    ''' Charge une Combobox avec la première colonne d'une Requete Sql.
    ''' </summary>
    ''' <param name="pComboBox">ComboBox.</param>
    ''' <param name="pADOcn">Connexion Sql.</param>
    ''' <param name="pReqSql">Requete Sql.</param>
    ''' <param name="pTryKeepVal">Tenter de conserver la valeur de la Combo si elle est toujours dans la liste.</param>
    ''' <param name="pUseDuplet">Si les deux premières colonnes retournées sont une Key et une Value, les charges dans la Combobox sous forme de Duplet (Objets.Duplet)</param>
    ''' <remarks></remarks>
    Public Shared Sub CBLoadFromQuery(pComboBox As ComboBox, pADOcn As ADODB.Connection, pReqSql As String, Optional pTryKeepVal As Boolean = False, Optional pDoNotClear As Boolean = False, Optional pUseDuplet As Boolean = False)
        Dim Tb As ADODB.Recordset
        Dim OldVal As String

        Tb = New ADODB.Recordset
        OldVal = pComboBox.Text
        If Not pDoNotClear Then pComboBox.Items.Clear()

        Tb.Open(pReqSql, pADOcn)
        Do While Not Tb.EOF
            If pUseDuplet Then
                pComboBox.Items.Add(New Duplet(Objets.GetStr(Tb.Fields(0).Value, False), Objets.GetStr(Tb.Fields(1).Value, False), Duplet.enTypeString.Value))
            Else
                pComboBox.Items.Add(Objets.GetStr(Tb.Fields(0).Value, False))
            End If

            Tb.MoveNext()
        Loop
        Tb.Close()
        If Runtime.InteropServices.Marshal.IsComObject(Tb) Then Runtime.InteropServices.Marshal.ReleaseComObject(Tb)
        ' The previous text is restored only when it is still in the list.
        If pTryKeepVal AndAlso pComboBox.Items.Contains(OldVal) Then pComboBox.Text = OldVal

    End Sub

    ''' <summary>
    ''' Renvoi l'enum correspondant à partir du string donné (le cast ne fonctionne pas :(
    ''' </summary>
    ''' <param name="pStr">pStr</param>
    ''' <returns>l'enum correspondant</returns>
    ''' <remarks></remarks>
    Public Shared Function Str2ServerType(pStr As String) As ADOTools.en_DataServerTypes
        ' Enum.Parse is case-sensitive here and throws on an unknown name. It also accepts a
        ' numeric string, so "9" gives HANADB.
        Return CType([Enum].Parse(GetType(en_DataServerTypes), pStr), en_DataServerTypes)
    End Function

    ''' <summary>
    ''' Affiche une requete SQL dans une fenêtre de résultat
    ''' </summary>
    ''' <param name="pADOcn">Connexion Sql.</param>
    ''' <param name="pSQLRequest">Requete Sql.</param>
    ''' <remarks></remarks>
    Public Shared Sub ShowSQLResult(pADOcn As ADODB.Connection, pSQLRequest As String, Optional pHeaderText As String = "Résultat de requête", Optional pAutoResize As Boolean = False, Optional pFrmParent As System.Windows.Forms.Form = Nothing, Optional pModale As Boolean = True)
        Dim fConsole As frmADOSQLResult
        fConsole = New frmADOSQLResult(pADOcn, pSQLRequest, pHeaderText, pAutoResize, pFrmParent)
        If pModale Then
            fConsole.ShowDialog()
        Else
            fConsole.Show()
        End If
    End Sub

    ''' <summary>
    ''' Construit un opérateur de recherche comparable à l'opérateur SQL Server LIKE
    ''' </summary>
    ''' <param name="pPattern">Modèle de recherche à utiliser pour la construction de la chaine de recherche</param>
    ''' <param name="pEscapeChar">Caractère à utiliser comme caractère d'échappement</param>
    ''' <param name="pWithEscape">Indique si il faut ajouter le caractère d'échappement à la fin de la condition</param>
    ''' <returns>Chaine de condition à ajouter à la clause WHERE</returns>
    ''' <remarks></remarks>
    Public Shared Function BuildLikeEscapeOperator(pPattern As String, Optional pEscapeChar As String = "\", Optional pWithEscape As Boolean = True) As String
        Dim DicRep As Generic.Dictionary(Of String, String)
        Dim DicKey As String
        DicRep = New Generic.Dictionary(Of String, String)
        ' "_" gets the escape character and "[" becomes "[[]". "%" is left as is, so it stays a
        ' wildcard. Example before quoting: "A_B[1" becomes "A\_B[[]1".
        DicRep.Add("_", pEscapeChar & "_")
        DicRep.Add("[", "[[]")

        Dim Pattern As String
        Pattern = pPattern
        For Each DicKey In DicRep.Keys
            Pattern = Pattern.Replace(DicKey, DicRep(DicKey))
        Next

        BuildLikeEscapeOperator = "LIKE '" & Objets.StrClean(Pattern, False) & "'"
        If pWithEscape Then BuildLikeEscapeOperator = BuildLikeEscapeOperator & " ESCAPE '" & pEscapeChar & "'"
    End Function
#End Region

#Region "SynchroQuerying - Classe permettant de gérer l'exécution de requête Sql en arrière plan de façon synchrone (locks)"
    ''' <summary>
    ''' Classe permettant de gérer l'exécution de requête Sql en arrière plan de façon synchrone (locks)
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SynchroQuerying
        ''' <summary>
        ''' Runs statements on one connection under the same lock as background executions, so they
        ''' never overlap a statement sent through Background_Execute.
        ''' </summary>
        Private ADOcn As ADODB.Connection
        Private Instance_Lock As New Object
        Private TransLock As Boolean = False

        Public Sub New(pADOcn As ADODB.Connection)
            ADOcn = pADOcn
        End Sub

        Public Function ExecuteQuery(pReqSql As String) As Integer
            ' Every method of this class takes the shared lock first and the instance lock second.
            ' Keeping that order prevents two calls from each holding one lock while waiting for
            ' the other.
            SyncLock ADOTools.Background_Execute_Lock
                SyncLock Instance_Lock
                    ADOcn.Execute(pReqSql)
                End SyncLock
            End SyncLock

            ' Nothing converts to 0 for an Integer result.
            Return Nothing
        End Function

        Public Sub BeginTrans()
            ' A second BeginTrans on this instance pumps messages until CommitTrans, RollbackTrans
            ' or ResetTransLock clears the flag.
            Do While TransLock
                System.Windows.Forms.Application.DoEvents()
            Loop
            TransLock = True
            SyncLock ADOTools.Background_Execute_Lock
                SyncLock Instance_Lock
                    ADOcn.BeginTrans()
                End SyncLock
            End SyncLock
        End Sub

        Public Sub CommitTrans()
            Try
                SyncLock ADOTools.Background_Execute_Lock
                    SyncLock Instance_Lock
                        ADOcn.CommitTrans()
                    End SyncLock
                End SyncLock
                ' The flag is cleared on failure as well, so a failed commit does not leave later
                ' BeginTrans calls waiting.
                TransLock = False
            Catch ex As Exception
                TransLock = False
                Throw
            End Try
        End Sub

        Public Sub RollbackTrans()
            Try
                SyncLock ADOTools.Background_Execute_Lock
                    SyncLock Instance_Lock
                        ADOcn.RollbackTrans()
                    End SyncLock
                End SyncLock
                TransLock = False
            Catch ex As Exception
                TransLock = False
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Clears only the flag. Any transaction open on the connection stays open.
        ''' </summary>
        Public Sub ResetTransLock()
            TransLock = False
        End Sub

    End Class
#End Region

#Region "Statement - Classe encapsulant une commande préparée"
    ''' <summary>
    ''' Classe Statement: Représentant une commande préparée qui est exécutée en arrière plan.
    ''' Permet de "bufferiser" les commandes devant être exécutées dans un programme
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Statement
        ''' <summary>
        ''' One registry per process, keyed by name. Add throws on a duplicate name and remove
        ''' ignores an unknown one.
        ''' </summary>
        Private Shared _PreparedStatement As New Generic.Dictionary(Of String, Statement)

        Private Command As ADODB.Command
        Private params As New Microsoft.VisualBasic.Collection
        Private _PrepareComplete As Boolean = False
        Public lastErrorString As String

        ''' <summary>
        ''' Retourne un Statement préparé à partir de son nom
        ''' </summary>
        ''' <param name="pStatementName">Nom du Statement préparé</param>
        ''' <returns>Instance Statement correspondant au nom transmis</returns>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property PreparedStatement(pStatementName As String) As Statement
            Get
                If _PreparedStatement.ContainsKey(pStatementName) Then
                    Return _PreparedStatement(pStatementName)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Supprimer un Statement
        ''' </summary>
        ''' <param name="pStatementName">Nom du Statement préparé</param>
        ''' <remarks></remarks>
        Public Shared Sub remove(pStatementName As String)
            If Exists(pStatementName) Then _PreparedStatement.Remove(pStatementName)
        End Sub

        ''' <summary>
        ''' Indique si le Statement existe
        ''' </summary>
        ''' <param name="pStatementName">Nom du Statement préparé</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Exists(pStatementName As String) As Boolean
            Return _PreparedStatement.ContainsKey(pStatementName)
        End Function

        ''' <summary>
        ''' Instances are created only through Add, which also registers them.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Indique si le Statement a été préparé
        ''' </summary>
        Public ReadOnly Property PrepareComplete As Boolean
            Get
                Return _PrepareComplete
            End Get
        End Property

        ''' <summary>
        ''' Ajoute une commande préparée à l'inventaire
        ''' </summary>
        ''' <param name="pStatementName">Nom du Statement préparé</param>
        ''' <param name="pReqSQL">Texte de la commande à exécuter</param>
        ''' <param name="pAdoCN">Connecteur ADO à utiliser pour la commande</param>
        ''' <param name="pParams">Paramètres de la commande</param>
        ''' <param name="ptimeOut">TimeOut</param>
        ''' <returns>Statement généré</returns>
        ''' <remarks></remarks>
        Public Shared Function Add(pStatementName As String, pReqSQL As String, ByRef pAdoCN As ADODB.Connection, Optional pParams As Microsoft.VisualBasic.Collection = Nothing, Optional ptimeOut As Integer = 60) As Statement
            If _PreparedStatement.ContainsKey(pStatementName) Then Throw New Exception("Statement already exists : " & pStatementName)

            Dim newStatement As New Statement
            newStatement.Command = New ADODB.Command
            newStatement.Command.CommandText = pReqSQL
            newStatement.Command.ActiveConnection = pAdoCN
            ' With Prepared True, ADO asks the provider to compile the command on its first
            ' execution.
            newStatement.Command.Prepared = True
            newStatement.Command.CommandTimeout = ptimeOut
            If pParams IsNot Nothing Then Objets.CopyCol(pParams, newStatement.params)
            _PreparedStatement.Add(pStatementName, newStatement)
            Return newStatement
        End Function

        ''' <summary>
        ''' Prépare le Statement en arrière plan
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Prepare()
            ' Preparation runs on a background thread, and its result is visible only through
            ' PrepareComplete and lastErrorString. IsBackground means the thread does not keep the
            ' process alive.
            Dim t As New System.Threading.Thread(AddressOf PrepareImediate)
            t.IsBackground = True
            t.Start()
        End Sub

        ''' <summary>
        ''' Prépare le Statement en synchrone
        ''' </summary>
        ''' <returns>True si préparation Ok, false sinon</returns>
        ''' <remarks></remarks>
        Public Function PrepareImediate() As Boolean
            Try
                For Each param As Object In params
                    ' Preparing executes the command once with every listed parameter set to NULL,
                    ' so the statement's effects happen once with those values.
                    Command.Parameters(param).Value = DBNull.Value
                Next
                Command.Execute()
                _PrepareComplete = True
                Return True

            Catch ex As Exception
                lastErrorString = ex.Message & vbCrLf & ex.StackTrace
                Return False

            End Try
        End Function

        ''' <summary>
        ''' Spécifie la valeur d'un paramètre
        ''' </summary>
        ''' <param name="pParamName">Nom du param</param>
        ''' <param name="pParamValue">Valeur du param</param>
        ''' <remarks></remarks>
        Public Sub SetParams(pParamName As Object, pParamValue As Object)
            If TypeOf pParamValue Is Date Then
                ' A Date equal to Nothing, that is 1 January 0001, is sent as DBNull.
                If pParamValue = Nothing Then
                    Command.Parameters(pParamName).Value = DBNull.Value
                Else
                    Command.Parameters(pParamName).Value = pParamValue
                End If
            Else
                If pParamValue Is Nothing Then
                    Command.Parameters(pParamName).Value = DBNull.Value
                Else
                    Command.Parameters(pParamName).Value = pParamValue
                End If
            End If

        End Sub

        ''' <summary>
        ''' Exécute une requete et retourne un RecordSet
        ''' </summary>
        ''' <returns>Le RecordSet généré</returns>
        ''' <remarks></remarks>
        Public Function ExecuteQuery() As ADODB.Recordset
            Return Command.Execute()
        End Function

        ''' <summary>
        ''' Exécute une commande
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ExecuteNonQuery()
            Command.Execute()
        End Sub

    End Class
#End Region

End Class
