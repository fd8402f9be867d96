' Opens database connections for an SAP Business One add-in, and stores and reads a
' per-application "reading" connection in a user table. The three GetADONET methods share one
' fallback pattern: try the current SQLSaveMode, then switch to Global_Registre, then to Database,
' and finally restore the original mode and rebuild the string with the first argument set to
' True. Because SQLSaveMode is shared state, it is always put back to its starting value before a
' method returns or throws. initIXVINOR_SBO_READPARAMS must have created the
' @IXVINOR_SBO_READPARAMS table before DefineReadingCon writes to it or GetReadingCnxString and
' GetReadingCnx read from it. All three of those methods derive the same key from the application
' name.
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports ObsaTix

Partial Public Class SBOTools


#Region "Connexion Sql via ADONET"

    'Obtient une connexion ADONET
    Public Shared Function GetADONETcnx() As System.Data.OleDb.OleDbConnection

        'Déclare les objets
        Dim cn As New OleDbConnection

        'Affecte les paramètres de connexion
        cn.ConnectionString = GetConnectionString(False, True)

        'Ouverture de connexion vers une base SQL Server
        Try

            ' The first attempt uses whatever SQLSaveMode is current. Any failure, not only a bad
            ' string, moves on to the fallback chain.
            cn.Open()

        Catch ex As Exception

            ' Keeps the caller's mode so every exit path can restore it. Each retry rebuilds the
            ' string after changing SQLSaveMode, so each attempt can produce a different
            ' connection string.
            Dim sSaveMode As enSQLSaveMode

            'cas (connexion avec ADOCon : Addins mal installé)

            sSaveMode = SQLSaveMode

            ' Second attempt, with the mode forced to Global_Registre.
            SQLSaveMode = enSQLSaveMode.Global_Registre
            Try
                'Affecte les paramètres de connexion
                cn.ConnectionString = GetConnectionString(False, True)
                cn.Open()

            Catch x As Exception
                SQLSaveMode = enSQLSaveMode.Database
                Try
                    'Affecte les paramètres de connexion
                    cn.ConnectionString = GetConnectionString(False, True)
                    cn.Open()

                Catch y As Exception

                    ' The mode is restored here, before the last attempt, because if the Open
                    ' below throws, the restore that follows the outer Try is never reached.
                    SQLSaveMode = sSaveMode
                    'Affecte les paramètres de connexion
                    cn.ConnectionString = GetConnectionString(True, True)
                    cn.Open()

                End Try

            End Try

            ' Reached only after the second or third attempt succeeds. The restore covers the
            ' paths that skipped the restore before the last attempt.
            SQLSaveMode = sSaveMode

        End Try

        ' The connection is returned already open. Closing and disposing it is the caller's job.
        Return cn

    End Function

    'Obtient une connexion ADONET
    Public Shared Function GetADONETODBCcnx() As System.Data.Odbc.OdbcConnection

        'Déclare les objets
        Dim cn As New OdbcConnection

        'Affecte les paramètres de connexion
        cn.ConnectionString = GetConnectionStringODBC(False)

        'Ouverture de connexion vers une base SQL Server
        Try

            ' Same four-step fallback as the OleDb version, but built with GetConnectionStringODBC
            ' for an OdbcConnection.
            cn.Open()

        Catch ex As Exception

            Dim s As enSQLSaveMode

            'cas (connexion avec ADOCon : Addins mal installé)

            s = SQLSaveMode
            ' The caller's mode is kept in s and restored both before the last attempt and after a
            ' successful retry.
            SQLSaveMode = enSQLSaveMode.Global_Registre
            Try
                'Affecte les paramètres de connexion
                cn.ConnectionString = GetConnectionStringODBC(False)
                cn.Open()

            Catch x As Exception

                SQLSaveMode = enSQLSaveMode.Database
                Try
                    'Affecte les paramètres de connexion
                    cn.ConnectionString = GetConnectionStringODBC(False)
                    cn.Open()

                Catch y As Exception

                    ' Restored before the final Open, so a throw from it still leaves SQLSaveMode
                    ' unchanged for the caller.
                    SQLSaveMode = s
                    'Affecte les paramètres de connexion
                    cn.ConnectionString = GetConnectionStringODBC(True)
                    cn.Open()

                End Try

            End Try

            SQLSaveMode = s

        End Try

        Return cn

    End Function

    ''' <summary>
    ''' Late-bound variant that opens the connection object the caller passes in. cn and pCn are the
    ''' same reference, and pCn is also passed to GetConnectionString. It uses the same fallback
    ''' over SQLSaveMode, then sets the company schema on HANA.
    ''' </summary>
    Public Shared Function GetADONETcnx(ByVal pCn) As Object

        'Déclare les objets
        Dim cn = pCn

        'Affecte les paramètres de connexion
        cn.ConnectionString = GetConnectionString(pCn, False)

        'Ouverture de connexion vers une base SQL Server
        Try
            cn.Open()
        Catch ex As Exception

            'cas (connexion avec Platforme mal installé)

            Dim sSaveMode As enSQLSaveMode

            sSaveMode = SQLSaveMode
            SQLSaveMode = enSQLSaveMode.Global_Registre
            Try

                'Affecte les paramètres de connexion
                cn.ConnectionString = GetConnectionString(pCn, False)
                cn.Open()

            Catch x As Exception
                SQLSaveMode = enSQLSaveMode.Database
                Try

                    'Affecte les paramètres de connexion
                    cn.ConnectionString = GetConnectionString(pCn, False)
                    cn.Open()

                Catch y As Exception
                    SQLSaveMode = sSaveMode

                    'Affecte les paramètres de connexion
                    cn.ConnectionString = GetConnectionString(pCn, True)
                    cn.Open()

                End Try
            End Try

            SQLSaveMode = sSaveMode

        End Try

        ' On HANA, SET SCHEMA makes unqualified table names in later statements resolve inside the
        ' company database schema. This runs only after one of the Open attempts has succeeded.
        If SBOcomp.DbServerType = SAPquadaTec.BoDataServerTypes.dst_HANADB Then
            ADONETTools.SqlExecute(pCn, "SET SCHEMA """ & SBOcomp.CompanyDB & """")
        End If

        Return cn

    End Function

#End Region

#Region "Connexion ADO SELECT en LECTURE SEULE"

    ''' <summary>
    ''' Creates the no-object user table and its five alphanumeric fields (Active, Server, Port,
    ''' Login, Password) when the table is missing, and returns True otherwise. It returns False on
    ''' the first Add that reports a non-zero code. A table that already exists is left as it is,
    ''' whatever fields it has.
    ''' </summary>
    Public Shared Function initIXVINOR_SBO_READPARAMS() As Boolean

        Dim eRetour As Integer

        Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD
        Dim oUserTablesMD As SAPquadaTec.UserTablesMD

        Dim sTableName As String

        sTableName = "IXVINOR_SBO_READPARAMS"

        If UDTExists(sTableName) = False Then

            oUserTablesMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserTables)

            'Création de la table de données
            oUserTablesMD.TableName = sTableName
            oUserTablesMD.TableDescription = "Paramètres B1A"
            oUserTablesMD.TableType = SAPquadaTec.BoUTBTableType.bott_NoObject

            eRetour = oUserTablesMD.Add()

            ' Each metadata object is released right after its Add and before the next one is
            ' requested.
            If System.Runtime.InteropServices.Marshal.IsComObject(oUserTablesMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserTablesMD)

            If eRetour <> 0 Then Return False

            'Paramètres

            'Active
            oUserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)

            'Création du champ
            oUserFieldsMD.TableName = sTableName
            ' Active holds a single character, which DefineReadingCon writes as "Y" or "N".
            oUserFieldsMD.Name = "Active"
            oUserFieldsMD.Description = "Connexion de lecture active"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 1

            eRetour = oUserFieldsMD.Add()

            If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)

            If eRetour <> 0 Then Return False

            'Server
            oUserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)

            'Création du champ
            oUserFieldsMD.TableName = sTableName
            oUserFieldsMD.Name = "Server"
            oUserFieldsMD.Description = "Server SQL"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 250

            eRetour = oUserFieldsMD.Add()

            If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)

            If eRetour <> 0 Then Return False

            'Port
            oUserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)

            'Création du champ
            oUserFieldsMD.TableName = sTableName
            oUserFieldsMD.Name = "Port"
            oUserFieldsMD.Description = "Port"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 250

            eRetour = oUserFieldsMD.Add()

            If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)

            If eRetour <> 0 Then Return False

            'Login
            oUserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)

            'Création du champ
            oUserFieldsMD.TableName = sTableName
            oUserFieldsMD.Name = "Login"
            oUserFieldsMD.Description = "Login"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 250

            eRetour = oUserFieldsMD.Add()

            If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)

            If eRetour <> 0 Then Return False

            'Password
            oUserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)

            'Création du champ
            oUserFieldsMD.TableName = sTableName
            oUserFieldsMD.Name = "Password"
            oUserFieldsMD.Description = "Password"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 250

            eRetour = oUserFieldsMD.Add()

            If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)

            If eRetour <> 0 Then Return False

        End If

        'Libération des objets
        oUserTablesMD = Nothing
        oUserFieldsMD = Nothing
        ' The references are cleared and a collection is forced so the released COM metadata
        ' objects are not held by the runtime.
        System.GC.Collect()

        Return True

    End Function

    ''' <summary>
    ''' Shows the parameters form pre-filled from the stored row for pAppname, or from HANA server
    ''' settings when there is none. On OK it replaces the row and returns True. On cancel it writes
    ''' nothing and returns False.
    ''' </summary>
    Public Shared Function DefineReadingCon(ByVal pAppname As String) As Boolean

        Dim frm As New frmReadingParams

        Dim rs As SAPquadaTec.Recordset
        Dim key

        rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        ' The same expression appears in GetReadingCnxString and GetReadingCnx. Changing it in one
        ' place only would leave stored passwords undecryptable there.
        key = MD5(pAppname & "K" & ChrW(168) & ".", False)

        ' Rows are looked up by Name. Stored fields carry the U_ prefix that Business One adds to
        ' user fields.
        rs.DoQuery("Select * from [@IXVINOR_SBO_READPARAMS] where Name='" & StrClean(pAppname, False) & "'")

        If rs.EoF = False Then
            frm.cReadingActive.Checked = (rs.Fields.Item("U_Active").Value = "Y")
            frm.tSQLServer2.Text = rs.Fields.Item("U_Server").Value
            frm.tPort.Text = rs.Fields.Item("U_Port").Value
            frm.tSQLLogin2.Text = rs.Fields.Item("U_Login").Value
            ' The password is stored encrypted and decrypted only for display in the form.
            frm.tSQLPassword2.Text = StrDecrypt(rs.Fields.Item("U_Password").Value, key, False)

        Else

            ' Builds the port as "3" + instance + "15". For example, instance "00" gives "30015".
            ' The host and the instance come from the IMCEsrv entry in SBO-COMMON.
            rs.DoQuery("SELECT CAST(hana_host AS VARCHAR(200))Host,'3'+CAST(instance AS VARCHAR(2))+'15' Port FROM  
(SELECT ParamValue as 'hana_host' FROM [SBO-COMMON]..SLSP T0  
   INNER JOIN [SBO-COMMON]..SLSPP T1 ON T1.CompID=T0.CompID AND T0.CompType='IMCEsrv' WHERE ParamKey='host')v1  
, 
(SELECT ParamValue as 'instance' FROM [SBO-COMMON]..SLSP T0 
   INNER JOIN [SBO-COMMON]..SLSPP T1 ON T1.CompID=T0.CompID AND T0.CompType='IMCEsrv' WHERE ParamKey='inst')v2")


            If rs.EoF = False Then
                frm.tSQLServer2.Text = rs.Fields.Item("Host").Value
                frm.tPort.Text = rs.Fields.Item("Port").Value
                ' The login defaults to SYSTEM only in this pre-fill case. The password is left
                ' empty.
                frm.tSQLLogin2.Text = "SYSTEM"
            End If

        End If

        frm.TopMost = True

        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Deleting before inserting makes saving a replace, so at most one row per application
            ' name comes from this method.
            rs.DoQuery("Delete from [@IXVINOR_SBO_READPARAMS] where Name='" & StrClean(pAppname, False) & "'")


            ' Code and Name both receive the cleaned application name. The password is encrypted
            ' with the key first, and the cipher text is then passed through StrClean like the
            ' other values.
            rs.DoQuery("Insert into [@IXVINOR_SBO_READPARAMS] (Code, Name, U_Active, U_Server, U_Port ,  U_Login, U_Password) values ('" & StrClean(pAppname, False) & "'," & _
             "'" & StrClean(pAppname, False) & "'," & _
             "'" & IIf(frm.cReadingActive.Checked, "Y", "N") & "'," & _
             "'" & StrClean(frm.tSQLServer2.Text, False) & "'," & _
             "'" & StrClean(frm.tPort.Text, False) & "'," & _
             "'" & StrClean(frm.tSQLLogin2.Text, False) & "'," & _
             "'" & StrClean(StrCrypt(frm.tSQLPassword2.Text, key), False) & "')")

            Return True

        Else
            Return False
        End If



    End Function

    ''' <summary>
    ''' Returns Nothing when no row exists for pAppname. It does not check the Active flag;
    ''' GetReadingCnx does that.
    ''' </summary>
    Public Shared Function GetReadingCnxString(ByVal pAppname As String) As String

        Dim rs As SAPquadaTec.Recordset
        Dim key

        rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        key = MD5(pAppname & "K" & ChrW(168) & ".", False)

        rs.DoQuery("Select * from [@IXVINOR_SBO_READPARAMS] where Name='" & StrClean(pAppname, False) & "'")

        If rs.EoF = False Then

            Dim cnxstring As String

            ' Produces a HANA ODBC string. For example, server "h" and port "30015" give
            ' SERVERNODE=h:30015, and DATABASE is always the current company database.
            cnxstring = "DRIVER={HDBODBC32};UID=" & rs.Fields.Item("U_Login").Value & ";PWD=" & StrDecrypt(rs.Fields.Item("U_Password").Value, key, False) & ";SERVERNODE=" & rs.Fields.Item("U_Server").Value & _
                ":" & rs.Fields.Item("U_Port").Value & ";DATABASE=" & SBOcomp.CompanyDB

            Return cnxstring

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns an open ADODB connection set to the company schema. It returns Nothing when there is
    ''' no row, when Active is "N", or when building or opening the connection fails.
    ''' </summary>
    Public Shared Function GetReadingCnx(ByVal pAppname As String) As ADODB.Connection

        Dim rs As SAPquadaTec.Recordset
        Dim key
        Dim cnString As String

        rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        key = MD5(pAppname & "K" & ChrW(168) & ".", False)

        rs.DoQuery("Select * from [@IXVINOR_SBO_READPARAMS] where Name='" & StrClean(pAppname, False) & "'")

        If rs.EoF = False Then

            ' Only the exact value "N" disables the connection. Any other value, including an
            ' empty one, goes on to connect.
            If rs.Fields.Item("U_Active").Value = "N" Then Return Nothing

            Dim cn As New ADODB.Connection

            Try

                ' The string is rebuilt by a second query on the same table.
                cnString = GetReadingCnxString(pAppname)

                cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient 'Pour utiliser recordcount

                cn.ConnectionString = cnString
                cn.Open()
                ' As in the late-bound GetADONETcnx, this sets the session schema so unqualified
                ' names resolve to the company database.
                cn.Execute("SET SCHEMA """ & SBOcomp.CompanyDB & """")

                Return (cn)

            Catch ex As Exception
                ' Any failure, including a failed SET SCHEMA, is swallowed and reported as
                ' Nothing, so callers must test the result before using it.
                Return Nothing
            End Try

        Else

            Return Nothing

        End If

    End Function

#End Region

End Class
