' Tracks which documents of form type "149" are open, by which application, machine, process and
' login, in the shared user table IXVINOR_DocOuverts, so that loading such a document can warn
' about or block a copy already open elsewhere. Init wires the UI application, DI company and
' optional ADO connection, may create the table, sets the two action policies (which also drive
' Enabled), starts the refresh timer and purges rows of dead local processes. UI events and each
' timer tick then insert or delete rows, and GetOpenState reads only rows whose LastSeen is recent
' enough. Every member is Shared, so this state is process-wide, and every statement runs through
' ADOcnx when UseADOcnx is True, otherwise through a DI recordset.
Imports ObsaTix

Public Class clsDocMonitor

#Region "Declarations"

    ''' <summary>
    ''' Raises Tick into Timer_Tick. It is created lazily by SetTimerAutoActu, and its Interval also
    ''' serves as the default freshness window in GetOpenState.
    ''' </summary>
    Public Shared WithEvents TimerAutoActu As Timer = Nothing
    ''' <summary>
    ''' Declared WithEvents, so assigning it in Init hooks the FormDataEvent, ItemEvent and
    ''' MenuEvent handlers below. While it is Nothing, timer ticks do nothing.
    ''' </summary>
    Public Shared WithEvents SBOapp As SAPbouiCOM.Application
    ''' <summary>
    ''' DI company used for table metadata and for recordset queries. It is filled lazily from
    ''' SBOTools or from the UI application's DI company.
    ''' </summary>
    Public Shared SBOcomp As SAPquadaTec.Company = Nothing
    ''' <summary>
    ''' Set to True only by Init, and only when a connection is passed to it. From then on every
    ''' write and query goes through ADOcnx instead of a DI recordset.
    ''' </summary>
    Public Shared UseADOcnx As Boolean = False
    Public Shared ADOcnx As ADODB.Connection
    ''' <summary>
    ''' Prefixes status bar messages only. It is unrelated to the U_AppName values such as "SAP"
    ''' that the methods write and filter on.
    ''' </summary>
    Public Shared AppName As String = Application.ProductName

    ''' <summary>
    ''' Both policies start as Ignore. They should be changed through the properties below so that
    ''' _Enabled is recomputed.
    ''' </summary>
    Private Shared _ActionOuvertureSAP_DevisDejaOuvertDansSAP As en_TypeAction = en_TypeAction.Ignore
    Private Shared _ActionOuvertureSAP_DevisDejaOuvertDansAutre As en_TypeAction = en_TypeAction.Ignore
#End Region

#Region "Enum"

    ''' <summary>
    ''' Policy applied when a document is loaded. Ignore skips the check, Informe only shows the
    ''' message, and Bloque shows it and also disables item "1" without registering the document.
    ''' </summary>
    Public Enum en_TypeAction
        Ignore = 0
        Informe = 1
        Bloque = 2
    End Enum
#End Region

#Region "CheckInstall"


    ''' <summary>
    ''' Creates the table, then each missing field, then the DocNum index. Each step checks
    ''' existence first, so an older install gets only what it lacks. It returns True when anything
    ''' was created. A failed Add throws with the company's last error description, and anything
    ''' already created stays in place. Every field is alphanumeric, so series, numbers, process IDs
    ''' and timestamps are all stored as text.
    ''' </summary>
    Public Shared Function CheckInstall() As Boolean

        Dim blnResult As Boolean = False
        Dim lErr As Long = 0
        ' Lets CheckInstall run before Init has assigned a company.
        If clsDocMonitor.SBOcomp Is Nothing Then clsDocMonitor.SBOcomp = SBOTools.SBOcomp


        ' The table has to exist before any of its fields can be added below.
        If SBOTools.UDTExists("IXVINOR_DocOuverts") = False Then
            Dim objUserTablesMD As SAPquadaTec.UserTablesMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserTables)
            objUserTablesMD.TableName = "IXVINOR_DocOuverts"
            objUserTablesMD.TableDescription = "Documents ouverts"
            objUserTablesMD.TableType = SAPquadaTec.BoUTBTableType.bott_NoObject
            lErr = objUserTablesMD.Add
            If lErr <> 0 Then Throw New Exception("Impossible de créer la table IXVINOR_DocOuverts : " & SBOcomp.GetLastErrorDescription)

            ' The metadata COM object is released at once rather than held until garbage
            ' collection.
            If Runtime.InteropServices.Marshal.IsComObject(objUserTablesMD) Then Runtime.InteropServices.Marshal.ReleaseComObject(objUserTablesMD)
            blnResult = True
        End If

        If SBOTools.UDFExists("IXVINOR_DocOuverts", "AppName") = False Then

            Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            oUserFieldsMD.TableName = "IXVINOR_DocOuverts"
            oUserFieldsMD.Name = "AppName"
            oUserFieldsMD.Description = "Application"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 250
            lErr = oUserFieldsMD.Add
            If lErr <> 0 Then Throw New Exception("Impossible de créer le champ 'AppName' pour la table 'IXVINOR_DocOuverts' : " & SBOcomp.GetLastErrorDescription)
            If Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
            blnResult = True
        End If

        If SBOTools.UDFExists("IXVINOR_DocOuverts", "HostName") = False Then
            Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            oUserFieldsMD.TableName = "IXVINOR_DocOuverts"
            oUserFieldsMD.Name = "HostName"
            oUserFieldsMD.Description = "Poste"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 250
            lErr = oUserFieldsMD.Add
            If lErr <> 0 Then Throw New Exception("Impossible de créer le champ 'HostName' pour la table 'IXVINOR_DocOuverts' : " & SBOcomp.GetLastErrorDescription)
            If Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
            blnResult = True
        End If

        If SBOTools.UDFExists("IXVINOR_DocOuverts", "ProcessID") = False Then
            Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            oUserFieldsMD.TableName = "IXVINOR_DocOuverts"
            oUserFieldsMD.Name = "ProcessID"
            oUserFieldsMD.Description = "ProcessID"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 250
            lErr = oUserFieldsMD.Add
            If lErr <> 0 Then Throw New Exception("Impossible de créer le champ 'ProcessID' pour la table 'IXVINOR_DocOuverts' : " & SBOcomp.GetLastErrorDescription)
            If Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
            blnResult = True
        End If

        If SBOTools.UDFExists("IXVINOR_DocOuverts", "LoginWin") = False Then
            Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            oUserFieldsMD.TableName = "IXVINOR_DocOuverts"
            oUserFieldsMD.Name = "LoginWin"
            oUserFieldsMD.Description = "Login Windows"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 250
            lErr = oUserFieldsMD.Add
            If lErr <> 0 Then Throw New Exception("Impossible de créer le champ 'LoginWin' pour la table 'IXVINOR_DocOuverts' : " & SBOcomp.GetLastErrorDescription)
            If Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
            blnResult = True
        End If

        If SBOTools.UDFExists("IXVINOR_DocOuverts", "LoginSBO") = False Then
            Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            oUserFieldsMD.TableName = "IXVINOR_DocOuverts"
            oUserFieldsMD.Name = "LoginSBO"
            oUserFieldsMD.Description = "Login SAP"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 250
            lErr = oUserFieldsMD.Add
            If lErr <> 0 Then Throw New Exception("Impossible de créer le champ 'LoginSBO' pour la table 'IXVINOR_DocOuverts' : " & SBOcomp.GetLastErrorDescription)
            If Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
            blnResult = True
        End If

        If SBOTools.UDFExists("IXVINOR_DocOuverts", "Series") = False Then
            Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            oUserFieldsMD.TableName = "IXVINOR_DocOuverts"
            oUserFieldsMD.Name = "Series"
            oUserFieldsMD.Description = "Souche"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.Size = 250
            lErr = oUserFieldsMD.Add
            If lErr <> 0 Then Throw New Exception("Impossible de créer le champ 'Series' pour la table 'IXVINOR_DocOuverts' : " & SBOcomp.GetLastErrorDescription)
            If Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
            blnResult = True
        End If


        If SBOTools.UDFExists("IXVINOR_DocOuverts", "DocNum") = False Then
            Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            oUserFieldsMD.TableName = "IXVINOR_DocOuverts"
            oUserFieldsMD.Name = "DocNum"
            oUserFieldsMD.Description = "Numero"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.Size = 250
            lErr = oUserFieldsMD.Add
            If lErr <> 0 Then Throw New Exception("Impossible de créer le champ 'DocNum' pour la table 'IXVINOR_DocOuverts' : " & SBOcomp.GetLastErrorDescription)
            If Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
            blnResult = True
        End If


        ' FirstSeen and LastSeen are text. WriteOpen fills them as "yyyy-MM-dd HH:mm:ss", a form
        ' the SQL Server DATEDIFF filters in ClearOlderThan and GetOpenState compare against
        ' GetDate().
        If SBOTools.UDFExists("IXVINOR_DocOuverts", "FirstSeen") = False Then
            Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            oUserFieldsMD.TableName = "IXVINOR_DocOuverts"
            oUserFieldsMD.Name = "FirstSeen"
            oUserFieldsMD.Description = "FirstSeen"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.Size = 250
            lErr = oUserFieldsMD.Add
            If lErr <> 0 Then Throw New Exception("Impossible de créer le champ 'FirstSeen' pour la table 'IXVINOR_DocOuverts' : " & SBOcomp.GetLastErrorDescription)
            If Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
            blnResult = True
        End If


        If SBOTools.UDFExists("IXVINOR_DocOuverts", "LastSeen") = False Then
            Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            oUserFieldsMD.TableName = "IXVINOR_DocOuverts"
            oUserFieldsMD.Name = "LastSeen"
            oUserFieldsMD.Description = "LastSeen"
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.Size = 250
            lErr = oUserFieldsMD.Add
            If lErr <> 0 Then Throw New Exception("Impossible de créer le champ 'LastSeen' pour la table 'IXVINOR_DocOuverts' : " & SBOcomp.GetLastErrorDescription)
            If Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
            blnResult = True
        End If


        ' AndAlso runs CreateIndex only when the index is missing. A nonzero result only shows a
        ' status bar warning, so installation still succeeds without the index.
        If SBOTools.IndexExists("IXVINOR_DocOuverts", "ixDocNum") = False AndAlso SBOTools.CreateIndex("IXVINOR_DocOuverts", "ixDocNum", "DocNum", False) <> 0 Then SBOTools.SetStatusBarMessage(AppName & " : Création de l'index @IXVINOR_DocOuverts.ixDocNum impossible. Performances réduites. " & SBOcomp.GetLastErrorDescription, SAPbouiCOM.BoMessageTime.bmt_Short, True)


        ' False means the table and all fields already existed; index creation does not affect the
        ' result.
        Return blnResult

    End Function
#End Region

#Region "Write"

    ''' <summary>
    ''' Inserts one new row on every call without looking for an existing one. Callers therefore
    ''' delete first: AutoActu clears its own rows, and the before-load data event removes the old
    ''' row. It exits when disabled or when SBOTools reports B1H, because the statement below is
    ''' T-SQL.
    ''' </summary>
    Shared Sub WriteOpen(pAppName As String, pSeries As Long, pDocNum As Long)
        Dim mstrSQL As String
        Dim mrecTmp As SAPquadaTec.Recordset
        If Enabled = False Then Exit Sub

        If SBOTools.IsB1HVersion Then
            SBOTools.AddLog("B1H not supported by clsDocMonitor.WriteOpen", 1)
            Exit Sub
        End If

        ' The key is computed inside a transaction that takes UPDLOCK and HOLDLOCK on the table,
        ' so concurrent inserters wait on the same maximum Code. Example: with a maximum Code of
        ' 41, @NextCode is "42", and stuff('00000000',7,2,'42') yields "00000042". On an empty
        ' table, coalesce gives 0+1, which yields "00000001". Code and Name both receive the
        ' padded value, and FirstSeen and LastSeen both receive the current time.
        mstrSQL = "begin tran" & vbCrLf &
            "declare @NextCode as varchar(8) ;" & vbCrLf &
            "select @NextCode=cast(coalesce(Max(cast(Code as int)),0)+1 as varchar(8)) FROM [@IXVINOR_DocOuverts] WITH (UPDLOCK, HOLDLOCK) ; " & vbCrLf &
            "select @NextCode=stuff('00000000',9-len(@NextCode),len(@NextCode),@NextCode) ; " & vbCrLf &
            "insert into [@IXVINOR_DocOuverts] (Code,Name, U_AppName, U_HostName,U_ProcessID, U_LoginWin, U_LoginSBO, U_Series, U_DocNum, U_FirstSeen, U_LastSeen) VALUES (@NextCode, @NextCode, '" & StrClean(pAppName, False) & "', '" & StrClean(System.Environment.MachineName, False) & "', '" & System.Diagnostics.Process.GetCurrentProcess.Id.ToString & "', '" & StrClean(System.Environment.UserName, False) & "', '" & StrClean(SBOcomp.UserName, False) & "', '" & pSeries.ToString & "', '" & pDocNum.ToString & "', '" & StrClean(Format(Date.Now, "yyyy-MM-dd HH:mm:ss"), False) & "', '" & StrClean(Format(Date.Now, "yyyy-MM-dd HH:mm:ss"), False) & "' ) ;" & vbCrLf &
            "commit"

        ' ADO executes the whole batch as one command. In the other branch a DI recordset runs it
        ' and is released right away.
        If UseADOcnx Then
            ADOcnx.Execute(mstrSQL)
        Else
            mrecTmp = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            mrecTmp.DoQuery(mstrSQL)
            If Runtime.InteropServices.Marshal.IsComObject(mrecTmp) Then Runtime.InteropServices.Marshal.ReleaseComObject(mrecTmp)
        End If

    End Sub

    ''' <summary>
    ''' Refreshes LastSeen on every row with this DocNum. The application filter is added only when
    ''' pAppName is not empty, and the series filter only when pSeries is 0 or more. Example:
    ''' WriteUpdate("", -1, 125) updates every row whose DocNum is "125", whatever its application,
    ''' series, host or process.
    ''' </summary>
    Shared Sub WriteUpdate(pAppName As String, pSeries As Long, pDocNum As Long)
        Dim mstrSQL As String
        If Enabled = False Then Exit Sub

        mstrSQL = "UPDATE ""@IXVINOR_DOCOUVERTS"" SET ""U_LastSeen""='" & StrClean(Format(Date.Now, "yyyy-MM-dd HH:mm:ss"), False) & "' WHERE ""U_DocNum""='" & pDocNum.ToString & "'"
        If pAppName <> "" Then mstrSQL = mstrSQL & " AND ""U_AppName""='" & StrClean(pAppName, False) & "'"
        If pSeries >= 0 Then mstrSQL = mstrSQL & " AND ""U_Series""='" & pSeries.ToString & "'"


        If UseADOcnx Then
            ADOcnx.Execute(mstrSQL)
        Else
            Dim mrecTmp As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            mrecTmp.DoQuery(mstrSQL)
            If Runtime.InteropServices.Marshal.IsComObject(mrecTmp) Then Runtime.InteropServices.Marshal.ReleaseComObject(mrecTmp)
        End If
    End Sub

    ''' <summary>
    ''' Deletes rows for this document number from any host and process. A pSeries of -1 matches
    ''' every series, and an empty pAppName matches every application.
    ''' </summary>
    Shared Sub WriteClose(pSeries As Long, pDocNum As Long, Optional pAppName As String = "")
        Dim mstrSQL As String
        If Enabled = False Then Exit Sub

        mstrSQL = "DELETE FROM ""@IXVINOR_DOCOUVERTS"" WHERE ""U_DocNum""='" & pDocNum.ToString & "'"
        If pSeries <> -1 Then mstrSQL = mstrSQL & " AND ""U_Series""='" & pSeries.ToString & "'"

        If pAppName <> "" Then mstrSQL = mstrSQL & " AND ""U_AppName""='" & StrClean(pAppName, False) & "'"

        If UseADOcnx Then
            ADOcnx.Execute(mstrSQL)
        Else
            Dim mrecTmp As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            mrecTmp.DoQuery(mstrSQL)
            If Runtime.InteropServices.Marshal.IsComObject(mrecTmp) Then Runtime.InteropServices.Marshal.ReleaseComObject(mrecTmp)
        End If


    End Sub

#End Region

#Region "Clear"
    ''' <summary>
    ''' Deletes the rows written by process pID on this machine, since process IDs are only
    ''' meaningful per host. Only the DI path is wrapped in Try: a failure there is logged at level
    ''' 1 and not raised, while an ADO failure propagates to the caller.
    ''' </summary>
    Shared Sub ClearForProcess(pID As Long, Optional pOnlyAppName As String = "")

        Dim mstrSQL As String
        If Enabled = False Then Exit Sub

        ' Rows match on U_ProcessID and this machine's U_HostName, plus U_AppName when given.
        mstrSQL = "DELETE FROM ""@IXVINOR_DOCOUVERTS"" WHERE ""U_ProcessID""='" & pID.ToString & "' AND ""U_HostName""='" & StrClean(System.Environment.MachineName, False) & "'"
        If pOnlyAppName <> "" Then mstrSQL = mstrSQL & " AND ""U_AppName""='" & StrClean(pOnlyAppName, False) & "'"


        ' Both lines are logged at level 6, so the statement can be traced at detailed log levels.
        SBOTools.AddLog("clsDocMonitor.ClearForProcess - UseADOcnx : " & UseADOcnx.ToString, 6)
        SBOTools.AddLog("clsDocMonitor.ClearForProcess - ReqSql : " & mstrSQL, 6)

        If UseADOcnx Then
            ADOcnx.Execute(mstrSQL)
        Else

            Try

                ' The company may still be unset when this runs before Init has assigned it.
                If SBOcomp Is Nothing Then SBOcomp = SBOTools.SBOcomp
                Dim mrecTmp As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                mrecTmp.DoQuery(mstrSQL)
                If Runtime.InteropServices.Marshal.IsComObject(mrecTmp) Then Runtime.InteropServices.Marshal.ReleaseComObject(mrecTmp)
            Catch ex As Exception
                SBOTools.AddLog("clsDocMonitor.ClearForProcess : " & ex.Message, 1)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Passing "SAP" removes only the rows this process wrote for UI forms and leaves rows it wrote
    ''' for other applications.
    ''' </summary>
    Shared Sub ClearForMyProcess(Optional pOnlyAppName As String = "")
        Dim mProcess As Process
        If Enabled = False Then Exit Sub

        mProcess = Process.GetCurrentProcess
        If Not mProcess Is Nothing Then
            SBOTools.AddLog("clsDocMonitor.ClearForMyProcess - pProcess.Id : " & mProcess.Id.ToString, 6)
            SBOTools.AddLog("clsDocMonitor.ClearForMyProcess - pOnlyAppName : " & pOnlyAppName, 6)
            clsDocMonitor.ClearForProcess(mProcess.Id, pOnlyAppName)
        End If
    End Sub
    ''' <summary>
    ''' Lists the process IDs recorded for this machine and Windows login. Process.GetProcessById
    ''' throws for an ID with no running process, and that exception is swallowed and leaves
    ''' mProcess Nothing. Rows are deleted when the process is missing or has exited.
    ''' ClearForProcess then deletes by ID and host only, so rows of any login under that ID go too.
    ''' A live process that now reuses an old ID keeps its rows.
    ''' </summary>
    Shared Sub ClearInexistantProcess()
        Dim mstrSQL As String

        Dim mProcess As Process
        If Enabled = False Then Exit Sub

        'Pour chaque UDT IXVINOR_DocOuverts
        '   Si le processus n'existe plus 
        '       Supprimer l'UDT

        mstrSQL = "SELECT ""U_ProcessID"" FROM ""@IXVINOR_DOCOUVERTS"" WHERE ""U_HostName""='" & StrClean(System.Environment.MachineName, False) & "' AND ""U_LoginWin""='" & StrClean(System.Environment.UserName, False) & "'"

        If UseADOcnx Then
            Dim myRS As New ADODB.Recordset
            myRS.Open(mstrSQL, ADOcnx)

            Do Until myRS.EOF
                ' The text column is converted implicitly to Long, so a value that is not numeric
                ' throws out of this loop.
                Dim mID As Long = myRS.Fields(0).Value
                mProcess = Nothing
                Try
                    mProcess = Process.GetProcessById(mID)
                Catch ex As Exception

                End Try
                If mProcess Is Nothing OrElse mProcess.HasExited Then
                    clsDocMonitor.ClearForProcess(mID)
                End If
                myRS.MoveNext()
            Loop
        Else
            Dim mrstTmp As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            mrstTmp.DoQuery(mstrSQL)
            Do While Not mrstTmp.EoF
                Dim mID As Long = mrstTmp.Fields.Item(0).Value
                mProcess = Nothing
                Try
                    mProcess = Process.GetProcessById(mID)
                Catch ex As Exception

                End Try
                If mProcess Is Nothing OrElse mProcess.HasExited Then
                    clsDocMonitor.ClearForProcess(mID)
                End If
                mrstTmp.MoveNext()
            Loop

            If Runtime.InteropServices.Marshal.IsComObject(mrstTmp) Then Runtime.InteropServices.Marshal.ReleaseComObject(mrstTmp)
        End If
    End Sub
    ''' <summary>
    ''' Deletes rows whose LastSeen is more than pSeconds old. Example: with pSeconds 60, a row last
    ''' seen 90 s ago is deleted, while one seen exactly 60 s ago is kept because the comparison is
    ''' strict. It is skipped on B1H because DATEDIFF and GetDate are T-SQL.
    ''' </summary>
    Shared Sub ClearOlderThan(pSeconds As Long)
        Dim mstrSQL As String

        If Enabled = False Then Exit Sub

        If SBOTools.IsB1HVersion Then
            SBOTools.AddLog("B1H not supported by clsDocMonitor.ClearOlderThan", 1)
            Exit Sub
        End If

        mstrSQL = "DELETE FROM ""@IXVINOR_DocOuverts"" WHERE DATEDIFF(s,U_LastSeen,GetDate())>" & pSeconds.ToString

        If UseADOcnx Then
            ADOcnx.Execute(mstrSQL)
        Else
            Dim mrecTmp As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            mrecTmp.DoQuery(mstrSQL)
            If Runtime.InteropServices.Marshal.IsComObject(mrecTmp) Then Runtime.InteropServices.Marshal.ReleaseComObject(mrecTmp)
        End If
    End Sub
#End Region

#Region "TimerAutoActu"

    ''' <summary>
    ''' Rebuilds this process's "SAP" rows on each tick. It first deletes them all, then inserts one
    ''' row per open form of type "149" whose item "1" is enabled and whose mode is OK, edit or
    ''' update. A form closed since the previous tick therefore disappears from the table. Each
    ''' re-inserted row gets the current time as both FirstSeen and LastSeen, which keeps it inside
    ''' GetOpenState's timer window.
    ''' </summary>
    Shared Sub AutoActu()
        'Procédure de mise à jour automatique de l'état "Ouvert" des documents

        Dim SboForms As SAPbouiCOM.Forms
        Dim mvarI As Integer
        Dim SboForm As SAPbouiCOM.Form

        If Enabled = False Then Exit Sub


        SboForms = SBOapp.Forms

        'First Clear !
        ClearForMyProcess("SAP")

        ' Forms is indexed from 0, so the loop covers Count forms.
        For mvarI = 0 To SboForms.Count - 1

            ' Any failure on one form is swallowed, so the other forms are still registered.
            Try

                SboForm = SboForms.Item(mvarI)

                ' Item "1" is disabled by the data event when the document is blocked, so blocked
                ' forms are never re-registered here.
                If SboForm.TypeEx = "149" Then
                    'Rafraichir UDT
                    If SboForm.Items.Item("1").Enabled AndAlso (SboForm.Mode = SAPbouiCOM.BoFormMode.fm_OK_MODE OrElse SboForm.Mode = SAPbouiCOM.BoFormMode.fm_EDIT_MODE OrElse SboForm.Mode = SAPbouiCOM.BoFormMode.fm_UPDATE_MODE) Then
                        ' The combo and edit values are strings that VB converts implicitly to the
                        ' Long parameters.
                        clsDocMonitor.WriteOpen("SAP", CType(SboForm.Items.Item("88").Specific, SAPbouiCOM.ComboBox).Value, CType(SboForm.Items.Item("8").Specific, SAPbouiCOM.EditText).Value)
                    End If
                End If
            Catch
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Exceptions from AutoActu are shown on the status bar. If that call fails too, both errors go
    ''' to a message box, so nothing escapes the timer.
    ''' </summary>
    Private Shared Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerAutoActu.Tick
        If Enabled = False Then Exit Sub

        Try
            If Not clsDocMonitor.SBOapp Is Nothing Then
                clsDocMonitor.AutoActu()
            End If
        Catch ex As Exception
            Try
                SBOTools.StatusBarSetText("clsDocMonitor : " & ex.Message & ex.StackTrace, SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            Catch ex2 As Exception
                MsgBox("clsDocMonitor : " & ex.Message & ex.StackTrace & "; " & ex2.Message & ex2.StackTrace)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Zero or a negative value stops an existing timer and never creates one. A positive value
    ''' creates the timer if needed and sets the interval in milliseconds: 30 gives 30000. Values
    ''' above 2147483 overflow the Integer multiplication. When the class is disabled, an already
    ''' running timer is left running, but Timer_Tick exits at once.
    ''' </summary>
    Shared Sub SetTimerAutoActu(pSeconds As Integer)

        If Enabled = False Then Exit Sub

        If pSeconds <= 0 Then
            If clsDocMonitor.TimerAutoActu IsNot Nothing Then clsDocMonitor.TimerAutoActu.Enabled = False
            Exit Sub
        End If

        If clsDocMonitor.TimerAutoActu Is Nothing Then clsDocMonitor.TimerAutoActu = New Timer

        clsDocMonitor.TimerAutoActu.Interval = pSeconds * 1000
        clsDocMonitor.TimerAutoActu.Enabled = clsDocMonitor.TimerAutoActu.Interval <> 0
    End Sub

#End Region

#Region "GetOpenState"

    ''' <summary>
    ''' Returns "" when the document has no live row, when the class is disabled, or on B1H.
    ''' Otherwise it returns a message built from the first matching row. pAppName keeps only that
    ''' application, while pNotAppName excludes one.
    ''' </summary>
    Shared Function GetOpenState(pSeries As Long, pDocNum As String _
                                 , Optional pSecondsMax As Long = -1 _
                                 , Optional pGetSecondsMaxFromTimer As Boolean = True _
                                 , Optional pAppName As String = "" _
                                 , Optional pNotAppName As String = "") As String
        Dim mstrSQL As String
        If Enabled = False Then Return ""

        If SBOTools.IsB1HVersion Then
            SBOTools.AddLog("B1H not supported by clsDocMonitor.GetOpenState", 1)
            Return ""
        End If

        mstrSQL = "SELECT * FROM ""@IXVINOR_DocOuverts"" WHERE ""U_Series""=" & pSeries.ToString & " AND ""U_DocNum""='" & StrClean(pDocNum, False) & "'"
        If pAppName <> "" Then mstrSQL = mstrSQL & " AND ""U_AppName""='" & StrClean(pAppName, False) & "'"
        If pNotAppName <> "" Then mstrSQL = mstrSQL & " AND ""U_AppName""<>'" & StrClean(pNotAppName, False) & "'"
        ' Sets the age window. An explicit pSecondsMax of 0 or more wins. Otherwise, if
        ' pGetSecondsMaxFromTimer is True and the timer exists, its Interval/1000 is used even
        ' when the timer is stopped. With neither, rows of any age match. Example: a 30000 ms
        ' timer keeps rows last seen less than 30 s ago.
        If pSecondsMax > -1 Then
            mstrSQL = mstrSQL & " AND DATEDIFF(s,U_LastSeen,GetDate())<" & pSecondsMax.ToString
        Else
            If pGetSecondsMaxFromTimer AndAlso Not TimerAutoActu Is Nothing Then
                mstrSQL = mstrSQL & " AND DATEDIFF(s,U_LastSeen,GetDate())<" & (TimerAutoActu.Interval / 1000).ToString
            End If
        End If

        If UseADOcnx Then

            Dim myRS As New ADODB.Recordset

            myRS.Open(mstrSQL, ADOcnx)

            ' Only the first returned row is reported, even when several clients hold the
            ' document.
            If myRS.EOF Then
                GetOpenState = ""
            Else
                GetOpenState = "Ce document est déjà ouvert par '" + myRS.Fields("U_LoginWin").Value + "' dans " + myRS.Fields("U_AppName").Value + " avec le login '" + myRS.Fields("U_LoginSBO").Value + "' sur le poste '" + myRS.Fields("U_HostName").Value + "'"
            End If
            myRS.Close()

        Else
            Dim mrecTmp As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            mrecTmp.DoQuery(mstrSQL)

            If mrecTmp.EoF Then
                GetOpenState = ""
            Else
                GetOpenState = "Ce document est déjà ouvert par '" + mrecTmp.Fields.Item("U_LoginWin").Value + "' dans " + mrecTmp.Fields.Item("U_AppName").Value + " avec le login '" + mrecTmp.Fields.Item("U_LoginSBO").Value + "' sur le poste '" + mrecTmp.Fields.Item("U_HostName").Value + "'"
            End If
            If Runtime.InteropServices.Marshal.IsComObject(mrecTmp) Then Runtime.InteropServices.Marshal.ReleaseComObject(mrecTmp)
        End If

    End Function

#End Region

#Region "SBO_SBO_Events"

    ''' <summary>
    ''' Handles data loads on forms of type "149". Before the load, it deletes the row this client
    ''' wrote for the values the form currently shows, but only if the form was registered (item "1"
    ''' enabled). After the load, it checks other "SAP" rows and then rows of other applications,
    ''' each only when its policy is not Ignore. Bloque on either match disables item "1" and writes
    ''' no row; otherwise the document is registered with WriteOpen. The inner Try reports on the
    ''' status bar, and the outer Try catches a failure of that report.
    ''' </summary>
    Private Shared Sub SBOapp_FormDataEvent(ByRef BusinessObjectInfo As SAPbouiCOM.BusinessObjectInfo, ByRef BubbleEvent As Boolean) Handles SBOapp.FormDataEvent
        If Enabled = False Then Exit Sub

        Try
            Try

                If BusinessObjectInfo.FormTypeEx = "149" AndAlso BusinessObjectInfo.EventType = SAPbouiCOM.BoEventTypes.et_FORM_DATA_LOAD Then
                    Dim SBOform As SAPbouiCOM.Form = SBOapp.Forms.Item(BusinessObjectInfo.FormUID)
                    ' xVal converts the combo and edit text to numbers. The Long document number
                    ' is later passed to GetOpenState's String parameter.
                    Dim mSeries As Integer = xVal(CType(SBOform.Items.Item("88").Specific, SAPbouiCOM.ComboBox).Value)
                    Dim mDocNum As Long = xVal(CType(SBOform.Items.Item("8").Specific, SAPbouiCOM.EditText).Value)
                    If BusinessObjectInfo.BeforeAction Then
                        If SBOform.Items.Item("1").Enabled Then clsDocMonitor.WriteClose(mSeries, mDocNum, "SAP")
                    Else
                        Dim mstrMsg As String = ""
                        Dim mblnBloq As Boolean = False
                        ' Re-enables item "1" first, so a block left by a previously loaded
                        ' document does not carry over.
                        SBOform.Items.Item("1").Enabled = True
                        If ActionOuvertureSAP_DevisDejaOuvertDansSAP <> clsDocMonitor.en_TypeAction.Ignore Then
                            ' -1 with True uses the timer window, so stale rows of crashed clients
                            ' are not reported.
                            mstrMsg = clsDocMonitor.GetOpenState(mSeries, mDocNum, -1, True, "SAP")
                            If mstrMsg <> "" Then
                                SBOapp.MessageBox(mstrMsg, 1, "Ok")
                                ' With Informe the message is shown but mblnBloq stays False, so
                                ' the document is still registered below.
                                If ActionOuvertureSAP_DevisDejaOuvertDansSAP = clsDocMonitor.en_TypeAction.Bloque Then mblnBloq = True
                            End If
                        End If
                        If ActionOuvertureSAP_DevisDejaOuvertDansAutre <> clsDocMonitor.en_TypeAction.Ignore Then
                            mstrMsg = clsDocMonitor.GetOpenState(mSeries, mDocNum, -1, True, "", "SAP")
                            If mstrMsg <> "" Then
                                SBOapp.MessageBox(mstrMsg, 1, "Ok")
                                If ActionOuvertureSAP_DevisDejaOuvertDansAutre = clsDocMonitor.en_TypeAction.Bloque Then mblnBloq = True
                            End If
                        End If
                        If mblnBloq Then
                            SBOform.Items.Item("1").Enabled = False
                        Else
                            SBOform.Items.Item("1").Enabled = True
                            clsDocMonitor.WriteOpen("SAP", mSeries, mDocNum)
                        End If
                    End If
                End If

            Catch ex As Exception
                SBOTools.SetStatusBarMessage(clsDocMonitor.AppName & " : SBOapp_FormDataEvent : " & ex.Message & ex.StackTrace, 5, True)
            End Try
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Exception DocMonitor")
        End Try
    End Sub

    ''' <summary>
    ''' Before a form of type "149" closes or unloads, its row is deleted. This happens only if the
    ''' form was registered, is not in find or add mode, and shows a document number that is not
    ''' empty.
    ''' </summary>
    Private Shared Sub SBOapp_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles SBOapp.ItemEvent
        Dim SBOform As SAPbouiCOM.Form

        If Enabled = False Then Exit Sub

        Try
            Try

                If pVal.FormTypeEx = "149" Then
                    If (pVal.EventType = SAPbouiCOM.BoEventTypes.et_FORM_CLOSE OrElse pVal.EventType = SAPbouiCOM.BoEventTypes.et_FORM_UNLOAD) And pVal.BeforeAction = True Then
                        SBOform = clsDocMonitor.SBOapp.Forms.Item(pVal.FormUID)
                        If SBOform.Items.Item("1").Enabled AndAlso SBOform.Mode <> SAPbouiCOM.BoFormMode.fm_FIND_MODE AndAlso SBOform.Mode <> SAPbouiCOM.BoFormMode.fm_ADD_MODE AndAlso Not CType(SBOform.Items.Item("8").Specific, SAPbouiCOM.EditText).Value Is Nothing AndAlso CType(SBOform.Items.Item("8").Specific, SAPbouiCOM.EditText).Value <> "" Then
                            'SAP Form Closed
                            clsDocMonitor.WriteClose(CType(SBOform.Items.Item("88").Specific, SAPbouiCOM.ComboBox).Value, CType(SBOform.Items.Item("8").Specific, SAPbouiCOM.EditText).Value, "SAP")
                        End If
                    End If

                End If

            Catch ex As Exception
                SBOTools.SetStatusBarMessage(clsDocMonitor.AppName & " : SBOapp_ItemEvent : " & ex.Message & ex.StackTrace, 5, True)
            End Try
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Exception DocMonitor")
        End Try

    End Sub

    ''' <summary>
    ''' Reacts only to the before-action of the two menu IDs, and only when the active form is of
    ''' type "149" and not in find or add mode.
    ''' </summary>
    Private Shared Sub SBOapp_MenuEvent(ByRef pVal As SAPbouiCOM.MenuEvent, ByRef BubbleEvent As Boolean) Handles SBOapp.MenuEvent
        Dim SBOform As SAPbouiCOM.Form
        Dim SboForms As SAPbouiCOM.Forms

        If Enabled = False Then Exit Sub

        Try
            Try

                If pVal.BeforeAction Then
                    ' Before either menu acts on the active form, the row for the document it
                    ' shows is removed when that form wrote it (item "1" enabled).
                    If pVal.MenuUID = "1282" OrElse pVal.MenuUID = "1281" Then
                        SboForms = clsDocMonitor.SBOapp.Forms
                        If Not SBOTools.SboActiveForm Is Nothing AndAlso SBOTools.SboActiveForm.TypeEx = "149" AndAlso SBOTools.SboActiveForm.Mode <> SAPbouiCOM.BoFormMode.fm_FIND_MODE AndAlso SBOTools.SboActiveForm.Mode <> SAPbouiCOM.BoFormMode.fm_ADD_MODE Then
                            SBOform = SBOTools.SboActiveForm
                            If SBOform.Items.Item("1").Enabled Then clsDocMonitor.WriteClose(CType(SBOform.Items.Item("88").Specific, SAPbouiCOM.ComboBox).Value, CType(SBOform.Items.Item("8").Specific, SAPbouiCOM.EditText).Value, "SAP")
                        End If
                    End If

                End If

            Catch ex As Exception
                SBOTools.SetStatusBarMessage(clsDocMonitor.AppName & " : SBOapp_MenuEvent : " & ex.Message & ex.StackTrace, 5, True)
            End Try
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Exception DocMonitor")
        End Try
    End Sub

    ''' <summary>
    ''' Runs setup in a set order. It assigns the UI application (which hooks its events), then the
    ''' company from the application's DI company or SBOTools, keeping one already set. It then
    ''' optionally switches to ADO and runs CheckInstall. Next it sets both policies, which
    ''' recomputes Enabled, before SetTimerAutoActu and ClearInexistantProcess test that flag. With
    ''' both policies Ignore, no timer starts and no purge runs. The default of -1 for
    ''' pTimerAutoActu leaves the timer off.
    ''' </summary>
    Shared Sub Init(Optional pSBOApp As SAPbouiCOM.Application = Nothing _
                    , Optional pActionOuvertureSAP_DevisDejaOuvertDansSAP As clsDocMonitor.en_TypeAction = clsDocMonitor.en_TypeAction.Ignore _
                    , Optional pActionOuvertureSAP_DevisDejaOuvertDansAutre As clsDocMonitor.en_TypeAction = clsDocMonitor.en_TypeAction.Bloque _
                    , Optional pTimerAutoActu As Integer = -1 _
                    , Optional pNotCheckInstall As Boolean = False _
                    , Optional pADOcnx As ADODB.Connection = Nothing)
        SBOTools.AddLog("clsDocMonitor.Init - Start", 4)

        clsDocMonitor.SBOapp = pSBOApp
        If clsDocMonitor.SBOapp Is Nothing Then clsDocMonitor.SBOapp = SBOTools.SBOapp
        If clsDocMonitor.SBOcomp Is Nothing Then
            If Not clsDocMonitor.SBOapp Is Nothing Then
                clsDocMonitor.SBOcomp = clsDocMonitor.SBOapp.Company.GetDICompany
            Else
                clsDocMonitor.SBOcomp = SBOTools.SBOcomp
            End If
        End If
        If pADOcnx IsNot Nothing Then
            clsDocMonitor.ADOcnx = pADOcnx
            clsDocMonitor.UseADOcnx = True
        End If

        ' Table creation is attempted only when the company login is "manager", and the call
        ' ignores the Enabled flag.
        If pNotCheckInstall = False AndAlso SBOcomp.UserName = "manager" Then clsDocMonitor.CheckInstall()

        clsDocMonitor.ActionOuvertureSAP_DevisDejaOuvertDansSAP = pActionOuvertureSAP_DevisDejaOuvertDansSAP
        clsDocMonitor.ActionOuvertureSAP_DevisDejaOuvertDansAutre = pActionOuvertureSAP_DevisDejaOuvertDansAutre

        clsDocMonitor.SetTimerAutoActu(pTimerAutoActu)
        ' Purging after the company and connection are set removes rows left by processes of this
        ' machine and login that ended without clearing their rows.
        clsDocMonitor.ClearInexistantProcess()

        SBOTools.AddLog("clsDocMonitor.Init - Done", 4)
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' The property has no declared type, so it is Object and the value is converted with CType to
    ''' the enum. Setting it recomputes _Enabled, which becomes False only when both policies are
    ''' Ignore. Example: setting this one to Ignore while the other is Bloque leaves Enabled True.
    ''' </summary>
    Shared Property ActionOuvertureSAP_DevisDejaOuvertDansSAP
        Get
            Return clsDocMonitor._ActionOuvertureSAP_DevisDejaOuvertDansSAP
        End Get
        Set(value)
            clsDocMonitor._ActionOuvertureSAP_DevisDejaOuvertDansSAP = CType(value, clsDocMonitor.en_TypeAction)
            clsDocMonitor._Enabled = If(clsDocMonitor._ActionOuvertureSAP_DevisDejaOuvertDansSAP = en_TypeAction.Ignore AndAlso clsDocMonitor._ActionOuvertureSAP_DevisDejaOuvertDansAutre = en_TypeAction.Ignore, False, True)
        End Set
    End Property
    ''' <summary>
    ''' Same recomputation as the other policy. Setting either property overrides any value assigned
    ''' directly to Enabled.
    ''' </summary>
    Shared Property ActionOuvertureSAP_DevisDejaOuvertDansAutre
        Get
            Return clsDocMonitor._ActionOuvertureSAP_DevisDejaOuvertDansAutre
        End Get
        Set(value)
            clsDocMonitor._ActionOuvertureSAP_DevisDejaOuvertDansAutre = CType(value, clsDocMonitor.en_TypeAction)
            clsDocMonitor._Enabled = If(clsDocMonitor._ActionOuvertureSAP_DevisDejaOuvertDansAutre = en_TypeAction.Ignore AndAlso clsDocMonitor._ActionOuvertureSAP_DevisDejaOuvertDansSAP = en_TypeAction.Ignore, False, True)
        End Set
    End Property

    ''' <summary>
    ''' Starts True, so every method runs before Init even though both policies default to Ignore.
    ''' </summary>
    Private Shared _Enabled As Boolean = True
    ''' <summary>
    ''' Every write, clear, query, timer and event method in the class exits early when this is
    ''' False. Only Init and CheckInstall ignore it.
    ''' </summary>
    Shared Property Enabled As Boolean
        Get
            Return _Enabled
        End Get
        Set(value As Boolean)
            _Enabled = value
        End Set
    End Property


#End Region

End Class
