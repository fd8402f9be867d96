' Logs the add-on's messages and wraps company transactions. InitLogTable creates the log, archive
' and settings user tables, plus a stored procedure that archives old rows. Depending on the
' shared flags, AddLog formats each message for the log file and queues an INSERT statement in
' `logs`. FlushLog runs the queued statements, but AddLog calls it only when the company object
' has no transaction open; otherwise EndTransaction flushes after closing the transaction.
' StartTransaction and EndTransaction also snapshot and, on rollback, restore the two backup
' collections, and turn alerts off and back on around the transaction.
Imports System.Runtime.InteropServices
Imports System.Web
Imports ObsaTix.Objets


Partial Public Class SBOTools

#Region "Publics Attributes"
    ''' <summary>
    ''' Chooses the SQL dialect throughout: when set, statements use SQLScript and the SYS catalog;
    ''' otherwise they use T-SQL batches with local variables and the sysobjects catalog.
    ''' </summary>
    Public Shared IsB1HVersion As Boolean

    Public Shared LogFile As String
    Public Shared LogAutoType As EnumLogType
    Public Shared LogInDB As Boolean
    Public Shared LogInFile As Boolean
    ''' <summary>
    ''' Upper bound for AddLog: a message whose level is greater than this value is dropped. Lower
    ''' numbers are more important, since StatusBarSetText maps errors to 0, warnings to 1 and
    ''' everything else to 3.
    ''' </summary>
    Public Shared LogLevel As Integer

    ''' <summary>
    ''' Paired with SAVcolBackupLinkServiceContract: StartTransaction passes this collection to
    ''' CopyCol to take a snapshot, and a rollback in EndTransaction copies the snapshot back.
    ''' </summary>
    Public Shared colBackupLinkServiceContract As New Collection
    Private Shared SAVcolBackupLinkServiceContract As Collection
    ''' <summary>
    ''' The class's own transaction flag. It is separate from SBOcomp.InTransaction, which AddLog
    ''' consults and which can already be false when EndTransaction runs.
    ''' </summary>
    Public Shared InTransaction As Boolean
    Public Shared colBackupLinkCustomerEquipmentCard As New Collection
    Private Shared SAVcolBackupLinkCustomerEquipmentCard As Collection

    Private Shared t As ADODB.Connection
#End Region


#Region "Logs"
    ''' <summary>
    ''' Queue of INSERT statements waiting for FlushLog. It is emptied only after a flush loop
    ''' completes without an outer exception.
    ''' </summary>
    Public Shared logs As New Collection

    ''' <summary>
    ''' Returns False as soon as any table or field Add reports a nonzero code, so the objects
    ''' created before that point stay in the database. Returns True once the archive procedure
    ''' exists or has been created. Query errors in the procedure step are rethrown.
    ''' </summary>
    Public Shared Function InitLogTable() As Boolean
        Dim errCode As Integer
        Dim cUserTable As SAPquadaTec.UserTablesMD = Nothing
        Dim cUDF As SAPquadaTec.UserFieldsMD = Nothing
        Dim rs As SAPquadaTec.Recordset
        Dim sQuery As String
        Dim sQueryHana1 As String

        ' The live and archive tables get identical field definitions in the same order. The
        ' archive procedure copies rows with "insert ... select *", which relies on the column
        ' lists matching.
        For Each tab As String In {"IXVINOR_SBOTLog", "IXVINOR_SBOTLogArc"}
            If Not UDTExists(tab) Then

                cUserTable = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserTables)

                cUserTable.TableName = tab
                cUserTable.TableDescription = "Logs IXVINOR_SBOTools"
                cUserTable.TableType = SAPquadaTec.BoUTBTableType.bott_NoObject
                errCode = cUserTable.Add
                ' Each metadata object is released right after its Add, before the next one is
                ' requested from SBOcomp.
                If System.Runtime.InteropServices.Marshal.IsComObject(cUserTable) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUserTable)
                If errCode <> 0 Then
                    Return False
                End If

                cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                cUDF.TableName = tab
                cUDF.Name = "DateTime"
                cUDF.Description = "Date et heure"
                cUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
                cUDF.EditSize = 50
                errCode = cUDF.Add
                If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
                If errCode <> 0 Then
                    Return False
                End If

                cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                cUDF.TableName = tab
                cUDF.Name = "Login"
                cUDF.Description = "Login SBO"
                cUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
                cUDF.EditSize = 30
                errCode = cUDF.Add
                If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
                If errCode <> 0 Then
                    Return False
                End If

                cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                cUDF.TableName = tab
                cUDF.Name = "UserName"
                cUDF.Description = "Utilisateur Win"
                cUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
                cUDF.EditSize = 100
                errCode = cUDF.Add
                If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
                If errCode <> 0 Then
                    Return False
                End If

                cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                cUDF.TableName = tab
                cUDF.Name = "HostName"
                cUDF.Description = "Poste"
                cUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
                cUDF.EditSize = 100
                errCode = cUDF.Add
                If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
                If errCode <> 0 Then
                    Return False
                End If

                cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                cUDF.TableName = tab
                cUDF.Name = "Details"
                cUDF.Description = "Details"
                cUDF.Type = SAPquadaTec.BoFieldTypes.db_Memo
                errCode = cUDF.Add
                If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
                ' The Level field object is requested here, before the Details error check, so an
                ' early return at that check leaves this object to the release block further down.
                cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                If errCode <> 0 Then
                    Return False
                End If

                cUDF.TableName = tab
                cUDF.Name = "Level"
                cUDF.Description = "Level"
                cUDF.Type = SAPquadaTec.BoFieldTypes.db_Numeric
                errCode = cUDF.Add
                If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
                If errCode <> 0 Then
                    Return False
                End If

                cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                cUDF.TableName = tab
                cUDF.Name = "TypeSBO"
                cUDF.Description = "Type SBO"
                cUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
                cUDF.Size = 30
                errCode = cUDF.Add
                If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
                If errCode <> 0 Then
                    Return False
                End If

            End If
        Next

        ' Settings table with username and hostname keys that default to "*", and file and
        ' database switches that default to "-", which is listed as "UserReg Pref.". LogLevel and
        ' LogAutoType both default to -1.
        If Not UDTExists("IXVINOR_SBOTLogP") Then
            cUserTable = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserTables)

            cUserTable.TableName = "IXVINOR_SBOTLogP"
            cUserTable.TableDescription = "Paramètres Logs IXVINOR_SBOTools"
            cUserTable.TableType = SAPquadaTec.BoUTBTableType.bott_NoObject
            errCode = cUserTable.Add
            If System.Runtime.InteropServices.Marshal.IsComObject(cUserTable) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUserTable)
            If errCode <> 0 Then
                Return False
            End If

            cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            cUDF.TableName = "IXVINOR_SBOTLogP"
            cUDF.Name = "Username"
            cUDF.Description = "Username"
            cUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            cUDF.Size = 30
            cUDF.DefaultValue = "*"
            errCode = cUDF.Add
            If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
            If errCode <> 0 Then
                Return False
            End If

            cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            cUDF.TableName = "IXVINOR_SBOTLogP"
            cUDF.Name = "Hostname"
            cUDF.Description = "Hostname"
            cUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            cUDF.Size = 30
            cUDF.DefaultValue = "*"
            errCode = cUDF.Add
            If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
            If errCode <> 0 Then
                Return False
            End If

            cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            cUDF.TableName = "IXVINOR_SBOTLogP"
            cUDF.Name = "LogInFile"
            cUDF.Description = "LogInFile"
            cUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            cUDF.Size = 1
            ' Each ValidValues entry is committed by ValidValues.Add. The third value "-" is
            ' assigned without an Add, and the DefaultValue is set to that same "-".
            cUDF.ValidValues.Value = "Y"
            cUDF.ValidValues.Description = "Yes"
            cUDF.ValidValues.Add()
            cUDF.ValidValues.Value = "N"
            cUDF.ValidValues.Description = "No"
            cUDF.ValidValues.Add()
            cUDF.ValidValues.Value = "-"
            cUDF.ValidValues.Description = "UserReg Pref."
            cUDF.DefaultValue = "-"
            errCode = cUDF.Add
            If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
            If errCode <> 0 Then
                Return False
            End If

            cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            cUDF.TableName = "IXVINOR_SBOTLogP"
            cUDF.Name = "LogInDB"
            cUDF.Description = "LogInDB"
            cUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            cUDF.ValidValues.Value = "Y"
            cUDF.ValidValues.Description = "Yes"
            cUDF.ValidValues.Add()
            cUDF.ValidValues.Value = "N"
            cUDF.ValidValues.Description = "No"
            cUDF.ValidValues.Add()
            cUDF.ValidValues.Value = "-"
            cUDF.ValidValues.Description = "UserReg Pref."
            cUDF.Size = 1
            cUDF.DefaultValue = "-"
            errCode = cUDF.Add
            If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
            If errCode <> 0 Then
                Return False
            End If

            cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            cUDF.TableName = "IXVINOR_SBOTLogP"
            cUDF.Name = "LogLevel"
            cUDF.Description = "LogLevel"
            cUDF.Type = SAPquadaTec.BoFieldTypes.db_Numeric
            cUDF.DefaultValue = -1
            errCode = cUDF.Add
            If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
            If errCode <> 0 Then
                Return False
            End If

            cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            cUDF.TableName = "IXVINOR_SBOTLogP"
            cUDF.Name = "LogAutoType"
            cUDF.Description = "LogAutoType"
            cUDF.Type = SAPquadaTec.BoFieldTypes.db_Numeric
            cUDF.DefaultValue = -1
            errCode = cUDF.Add
            If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
            If errCode <> 0 Then
                Return False
            End If


            cUDF = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            cUDF.TableName = "IXVINOR_SBOTLogP"
            cUDF.Name = "LogFile"
            cUDF.Description = "LogFile"
            cUDF.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            cUDF.Size = 250
            cUDF.DefaultValue = ""
            errCode = cUDF.Add
            If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)
            If errCode <> 0 Then
                Return False
            End If

        End If
        ' Releases whichever metadata objects are still referenced. This covers paths where the
        ' last reference was not released inside the blocks above, such as the field object
        ' fetched at the Details step.
        If Not cUserTable Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(cUserTable) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUserTable)
        End If
        If Not cUDF Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(cUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cUDF)

        End If

        cUserTable = Nothing
        cUDF = Nothing
        ' Forces a collection so the released metadata wrappers are finalised before the recordset
        ' query runs.
        GC.Collect()

        rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        Try

            ' Creates the archive procedure only when the catalog query returns no row, so
            ' repeated calls leave an existing procedure untouched.
            If Not IsB1HVersion Then

                rs.DoQuery("SELECT 1 FROM sysobjects WHERE name='IXVINOR_ArchiveLog' and xtype='P'")
                If rs.EoF Then
                    ' The T-SQL procedure computes a pivot of now minus 7 days. Inside one
                    ' transaction it copies live rows whose U_DateTime is at or before the pivot
                    ' into the archive, then deletes them from the live table. The pieces are
                    ' joined with tabs only, with no line breaks.
                    sQuery = "create proc IXVINOR_ArchiveLog as" & _
                             vbTab & vbTab & "begin tran" & _
                             vbTab & vbTab & "declare @DatePivot as datetime" & _
                             vbTab & vbTab & "select @DatePivot =DateAdd(d,-7,GetDate())" & _
                             vbTab & vbTab & "insert into [@IXVINOR_SBOTLogArc] select * from [@IXVINOR_SBOTLog] where U_DateTime<=@DatePivot" & _
                             vbTab & vbTab & "delete from [@IXVINOR_SBOTLog] where U_DateTime<=@DatePivot" & _
                             vbTab & vbTab & "commit tran"
                    rs.DoQuery(sQuery)
                End If
            Else

                ' The catalog lookup is restricted to the current company's schema, so a procedure
                ' with the same name in another schema does not count as existing.
                rs.DoQuery("SELECT 1 FROM ""SYS"".""OBJECTS"" where ""OBJECT_NAME""='IXVINOR_ArchiveLog' and ""OBJECT_TYPE""='PROCEDURE' and ""SCHEMA_NAME""='" + StrClean(SBOcomp.CompanyDB, False) + "'")
                If rs.EoF Then
                    ' The SQLScript version uses ADD_DAYS on Current_Date, so its pivot is
                    ' midnight 7 days ago rather than the current time 7 days ago. Table names are
                    ' upper-case here because identifiers are quoted.
                    sQueryHana1 = "create procedure ""IXVINOR_ArchiveLog"" " & Chr(13) & Chr(10) &
                                    "LANGUAGE SQLSCRIPT " & Chr(13) & Chr(10) &
                                    "AS " & Chr(13) & Chr(10) &
                                    "DatePivot timestamp; " & Chr(13) & Chr(10) &
                                    "begin " & Chr(13) & Chr(10) &
                                    "DatePivot:= ADD_DAYS(Current_Date,-7) ; " & Chr(13) & Chr(10) &
                                    "insert into ""@IXVINOR_SBOTLOGARC"" select * from ""@IXVINOR_SBOTLOG"" where ""U_DateTime""<=:DatePivot; " & Chr(13) & Chr(10) &
                                    "delete from ""@IXVINOR_SBOTLOG"" where ""U_DateTime""<=:DatePivot; " & Chr(13) & Chr(10) &
                                    "end"
                    rs.DoQuery(sQueryHana1)

                End If
            End If

            If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)

        Catch ex As Exception
            If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)
            Throw ex
        End Try

        Return True

    End Function
	
    ''' <summary>
    ''' Applies the level filter, builds one text line for the file, and builds one INSERT for the
    ''' database. The INSERT is queued and is flushed immediately only when no company transaction
    ''' is open.
    ''' </summary>
    Public Shared Sub AddLog(ByVal pMessage As String, ByVal pLevel As Integer, ByVal Type As SAPbouiCOM.BoStatusBarMessageType)
        Dim sMessage As String
        Dim sSQL As String


        ' Example: with LogLevel 3, a call at level 5 returns here and writes nothing anywhere; a
        ' call at level 1 goes on.
        If pLevel > LogLevel Then Exit Sub

        ' File line layout: timestamp, level, message type, SBO login (or "N/A" when no company is
        ' connected), Windows user, machine name, then the message, separated by " - ".
        sMessage = Format(Date.Now, "yyyy/MM/dd HH:mm:ss") + _
                    " - " + pLevel.ToString + _
                    " - " + Type.ToString + _
                    " - "

        If Not SBOcomp Is Nothing Then
            sMessage += SBOcomp.UserName
        Else
            sMessage += "N/A"
        End If

        sMessage = sMessage & _
                    " - " + Environment.UserName + _
                    " - " + Environment.MachineName + _
                    " - " + pMessage

        If LogInFile Then
            ObsaTix.Objets.FileWrite(LogFile, sMessage & vbCrLf, True, False, Nothing)
        End If

        If LogInDB Then

            sSQL = ""
            If Not IsB1HVersion Then
                ' T-SQL only: computes the next Code inside the batch. Example: if the maximum
                ' numeric Code is 41, @NextCode becomes '42'. stuff('00000000', 9-2, 2, '42') then
                ' replaces the last two zeros, giving '00000042'. An empty table gives '00000001'.
                ' The updlock hint is meant to hold the read until commit.
                sSQL = "begin tran" & Chr(13) & Chr(10) & _
                    "declare @NextCode as varchar(8) ;" & Chr(13) & Chr(10) & _
                    "select @NextCode=cast(coalesce(Max(cast(Code as int)),0)+1 as varchar(8)) FROM [@IXVINOR_SBOTLog] updlock ; " & Chr(13) & Chr(10) & _
                    "select @NextCode=stuff('00000000',9-len(@NextCode),len(@NextCode),@NextCode) ; " & Chr(13) & Chr(10)
            End If
            ' In both dialects @NextCode fills Code and Name. In T-SQL it is the variable declared
            ' above. In the other dialect it is left as literal text, and FlushLog replaces it
            ' with a quoted code. The timestamp is stored as text in U_DateTime.
            sSQL = sSQL & _
                "insert into ""@IXVINOR_SBOTLOG"" (""Code"",""Name"", ""U_DateTime"", ""U_Login"",""U_UserName"",""U_HostName"",""U_Details"", ""U_Level"", ""U_TypeSBO"") VALUES " & _
                "(@NextCode, " & _
                "@NextCode, '" & _
                StrClean(Format(Date.Now, "yyyy-MM-dd HH:mm:ss"), False) & "', '" & _
                StrClean(SBOcomp.UserName, False) & "','" & _
                StrClean(Environment.UserName, False) & "','" & _
                StrClean(Environment.MachineName, False) & "','" & _
                StrClean(pMessage, False) & "'," & _
                pLevel.ToString & _
                        ",'" & StrClean(Type.ToString, False) & "')"
            If Not IsB1HVersion Then
                sSQL = sSQL & "; " & Chr(13) & Chr(10) & "commit" & Chr(13) & Chr(10)
            End If
            logs.Add(sSQL)
            ' While the company object reports an open transaction, statements stay queued.
            ' EndTransaction flushes them after closing the transaction.
            If Not SBOcomp.InTransaction Then
                FlushLog()
            End If
        End If
    End Sub

    Public Shared Sub AddLog(ByVal pMessage As String, Optional ByVal pLevel As Integer = 0)
        ' Passes -1 as the message type, which matches no named status bar type, so Type.ToString
        ' gives "-1" in the log text and in U_TypeSBO.
        AddLog(pMessage, pLevel, -1)
    End Sub

    Public Shared Sub AddLog(ByVal pMessage As String, ByVal Type As SAPbouiCOM.BoStatusBarMessageType)
        AddLog(pMessage, 0, Type)
    End Sub

    ''' <summary>
    ''' Logs the text returned by GetSystemInfos. The default level 3 means it is recorded only when
    ''' LogLevel is at least 3.
    ''' </summary>
    Public Shared Sub LogSystemInfos(Optional ByVal pLevel As Integer = 3)
        AddLog(ObsaTix.Objets.GetSystemInfos(), pLevel)
    End Sub

    ''' <summary>
    ''' Runs every queued statement on one recordset. A statement that fails is retried once. If the
    ''' retry also fails, a warning with the first error is appended to the log file when LogInFile
    ''' is set, and the loop moves on. The queue is cleared only when no outer exception escapes.
    ''' </summary>
    Public Shared Sub FlushLog()
        Dim NextCode As String
        Dim sSQL As String
        Dim rs As SAPquadaTec.Recordset

        ' The starting value is used only in the non-T-SQL dialect. T-SQL statements carry their
        ' own code computation, so the value counted here is ignored on that path.
        NextCode = "00000000"

        rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        Try
            If IsB1HVersion Then

                ' Locks the table exclusively so the maximum Code read next cannot change before
                ' the queued rows are inserted. The lock lasts until the explicit COMMIT after the
                ' loop.
                rs.DoQuery("LOCK TABLE ""@IXVINOR_SBOTLOG"" IN EXCLUSIVE MODE")
                rs.DoQuery("SELECT MAX(""Code"") FROM ""@IXVINOR_SBOTLOG""")
                ' Example: if the maximum Code is "00000041", xVal gives 41 and the next code is
                ' "00000042". The 8-digit zero-padded format matches the width used on the T-SQL
                ' side.
                NextCode = Format(xVal(GetStr(rs.Fields.Item(0).Value, False)) + 1, "00000000")

            End If
            For Each sSQL In logs
                Try
                    If IsB1HVersion Then
                        ' Substitutes a quoted code for both @NextCode placeholders in the
                        ' statement, giving Code and Name the same value.
                        sSQL = sSQL.Replace("@NextCode", "'" & NextCode & "'")
                    End If

                    rs.DoQuery(sSQL)
                Catch ex As Exception
                    Try
                        rs.DoQuery(sSQL)
                    Catch ex2 As Exception
                        If LogInFile Then
                            ObsaTix.Objets.FileWrite(LogFile, "Attention : impossible d'enregistrer le log dans la base de données : " & ex.Message & vbCrLf, True, False, Nothing)
                        End If

                    End Try
                End Try
                ' The code advances after every statement, including one that failed twice, so a
                ' failed row leaves a gap in the numbering rather than a reused code.
                NextCode = Format(xVal(GetStr(NextCode, False)) + 1, "00000000")
            Next

            If IsB1HVersion Then
                rs.DoQuery("COMMIT")
            End If

            If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)

        Catch ex As Exception
            If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)
            ' Rethrowing skips logs.Clear, so the statements stay queued for the next flush.
            Throw
        End Try

        logs.Clear()

    End Sub

#End Region

#Region "Routine"

    ''' <summary>
    ''' Only one transaction may be open at a time: a second call logs at level 1 and throws. The
    ''' backup collections are snapshotted before the company transaction starts, so EndTransaction
    ''' can restore them on rollback.
    ''' </summary>
    Public Shared Sub StartTransaction(Optional ByVal pInfos As String = "")
        If Not InTransaction Then
            AddLog("Début de transaction : " & pInfos, 5)
            CopyCol(colBackupLinkCustomerEquipmentCard, SAVcolBackupLinkCustomerEquipmentCard)
            CopyCol(colBackupLinkServiceContract, SAVcolBackupLinkServiceContract)
            InTransaction = True
            SBOcomp.StartTransaction()
            ' Alerts stay disabled until EndTransaction re-enables them, on both its normal and
            ' its error path.
            If Not SBOapp Is Nothing Then SBOapp.Company.EnableAlerts = False
        Else
            AddLog("Tentative de début de transaction échouée : transaction déjà ouverte", 1)
            Throw New Exception("Transaction déja ouverte. Impossible d'en ouvrir une autre")
        End If
    End Sub


    ''' <summary>
    ''' Ends the company transaction only if the company object still reports one open; otherwise a
    ''' rollback is only logged as already done. On rollback, the backup collections are restored
    ''' from their snapshots, and a message box is shown when pMessageBoxIfRollback is set. FlushLog
    ''' then writes the log rows queued during the transaction.
    ''' </summary>
    Public Shared Sub EndTransaction(ByVal pType As SAPquadaTec.BoWfTransOpt, Optional ByVal pLogIfRollback As Boolean = True, Optional ByVal pLogLevel As Integer = 3, Optional ByVal pMessageBoxIfRollback As Boolean = False, Optional ByVal pMessageBox_Text As String = "Opération annulée")

        Try

            If InTransaction Then
                If SBOcomp.InTransaction Then
                    SBOcomp.EndTransaction(pType)
                    If pType = SAPquadaTec.BoWfTransOpt.wf_RollBack Then
                        If pLogIfRollback Then AddLog("Rollback DI effectué", 3)
                    End If
                Else
                    If pType = SAPquadaTec.BoWfTransOpt.wf_RollBack Then
                        If pLogIfRollback Then AddLog("Rollback DI déja effectué", 3)
                    End If
                End If
                If pType = SAPquadaTec.BoWfTransOpt.wf_RollBack Then
                    CopyCol(SAVcolBackupLinkCustomerEquipmentCard, colBackupLinkCustomerEquipmentCard)
                    CopyCol(SAVcolBackupLinkServiceContract, colBackupLinkServiceContract)
                    If pMessageBoxIfRollback Then
                        SBOapp.MessageBox(pMessageBox_Text, 1, "Ok", "", "")
                    End If
                End If

                ' The flag is cleared before FlushLog, so an exception thrown by the flush still
                ' leaves the class outside a transaction.
                InTransaction = False

                FlushLog()
            Else
                ' Calling this without a matching StartTransaction throws here, after which the
                ' catch block re-enables alerts and rethrows.
                Throw New Exception("Aucune transaction ouverte. Impossible de fermer la transaction")
            End If

            If Not SBOapp Is Nothing Then SBOapp.Company.EnableAlerts = True

        Catch ex As Exception
            If Not SBOapp Is Nothing Then SBOapp.Company.EnableAlerts = True
            Throw

        End Try

    End Sub


#End Region

#Region "StatusBar"

    ''' <summary>
    ''' Sends the message to the log first when LogAutoType selects its type, then shows it on the
    ''' status bar when an application object exists. Example: with LogWarningAndError and a
    ''' warning, the message is logged at level 1 and is then filtered by LogLevel in AddLog.
    ''' </summary>
    Public Shared Sub StatusBarSetText(ByVal pMessage As String, Optional ByVal Seconds As SAPbouiCOM.BoMessageTime = 20, Optional ByVal Type As SAPbouiCOM.BoStatusBarMessageType = SAPbouiCOM.BoStatusBarMessageType.smt_Success)
        Dim Level As Integer

        ' LogNone and LogAll are checked first. LogError logs errors only; LogWarningAndError logs
        ' errors and warnings. Any other combination skips straight to the status bar.
        If LogAutoType = EnumLogType.LogNone Then GoTo MsgSBO
        If LogAutoType = EnumLogType.LogAll Then GoTo LogMsg
        If LogAutoType = EnumLogType.LogError And Type = SAPbouiCOM.BoStatusBarMessageType.smt_Error Then GoTo LogMsg
        If LogAutoType = EnumLogType.LogWarningAndError And (Type = SAPbouiCOM.BoStatusBarMessageType.smt_Error Or Type = SAPbouiCOM.BoStatusBarMessageType.smt_Warning) Then GoTo LogMsg
        GoTo MsgSBO

LogMsg:
        ' The levels assigned here are what AddLog compares against LogLevel, so errors at 0 pass
        ' any LogLevel of 0 or more.
        Select Case Type
            Case SAPbouiCOM.BoStatusBarMessageType.smt_Error
                Level = 0
            Case SAPbouiCOM.BoStatusBarMessageType.smt_Warning
                Level = 1
            Case Else
                Level = 3
        End Select

        AddLog(pMessage, Level, Type)

MsgSBO:
        If Not SBOapp Is Nothing Then
            SBOapp.StatusBar.SetText(pMessage, Seconds, Type)
        End If

    End Sub

    ''' <summary>
    ''' Maps the boolean to a status bar type: errors by default, otherwise success. It never
    ''' produces a warning type, so under LogWarningAndError only its error messages are logged.
    ''' </summary>
    Public Shared Sub SetStatusBarMessage(ByVal pMessage As String, Optional ByVal Seconds As SAPbouiCOM.BoMessageTime = 20, Optional ByVal IsError As Boolean = True)
        If IsError Then
            StatusBarSetText(pMessage, Seconds, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
        Else
            StatusBarSetText(pMessage, Seconds, SAPbouiCOM.BoStatusBarMessageType.smt_Success)
        End If
    End Sub

#End Region

End Class
