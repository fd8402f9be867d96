' Shared helpers that set up a SQL Server linked server to HANA from parameters stored in a user
' table, fill WinForms combo and checked-list boxes from company tables through SAPquadaTec
' recordsets, and convert server-type enum values to and from display strings. Object types, names
' and document keys are mapped with the embedded semicolon-separated file resObjectTypesNames.txt,
' whose first line is always skipped; two of these lookups cache it in Static locals on their
' first call. The list fillers leave a control alone once it has items. A private loader class
' shows an XML form after its saved settings are applied, and an item-event handler routes license
' and search dialog events.
Imports System.Web
Imports System.IO
Imports SAPquadaTec
Imports SAPbouiCOM
Imports System.Xml
Imports System.Runtime.InteropServices.Marshal
Imports ObsaTix.Objets
Imports LicenseLib
Imports ADODB


Partial Public Class SBOTools

    ''' <summary>
    ''' When a server of that name is already in master..sysservers, nothing at all is done.
    ''' Otherwise the whole setup runs in a fixed order: create the server, map the login, then set
    ''' options. The login and option calls refer to the server by name, so they must follow
    ''' sp_addlinkedserver.
    ''' </summary>
    Public Shared Sub CreateHanaLinkedServer(ByVal pAppname As String, ByVal Adocn As Connection, ByVal LinkedServerName As String)
        'create linked server only if it doens't already exists
        If Adocn.Execute("SELECT * FROM master..sysservers where srvname = '" & StrClean(LinkedServerName, False) & "'").EOF Then
            ' The SQL Server edition string decides below which ODBC driver name goes into the
            ' provider string.
            Dim rs As ADODB.Recordset = Adocn.Execute("SELECT SERVERPROPERTY('Edition')")
            Dim oRecordSet As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

            Dim MotDPasse

            'récupèration des paramètres à utiliser
            MotDPasse = MD5(pAppname & "K¨.", False)
            ' Login, password, server and port are read from the row whose Name equals the
            ' application name. The target database is always the current company database.
            oRecordSet.DoQuery("Select * from [@IXVINOR_SBO_READPARAMS] where Name='" & StrClean(pAppname, False) & "'")

            ' With no matching parameter row, the method throws instead of creating a partial
            ' linked server.
            If Not oRecordSet.EoF Then
                ' An edition string containing "64-bit" selects HDBODBC; any other edition selects
                ' HDBODBC32. Both calls are otherwise identical.
                If rs.Fields(0).Value.ToString.Contains("64-bit") Then
                    Adocn.Execute("EXEC master.dbo.sp_addlinkedserver @server = N'" & StrClean(LinkedServerName, False) & "', @srvproduct=N'" & StrClean(LinkedServerName, False) & "', @provider=N'MSDASQL', @provstr=N'DRIVER={HDBODBC};UID=" & StrClean(oRecordSet.Fields.Item("U_Login").Value.ToString, False) & ";PWD=" & StrClean(StrDecrypt(oRecordSet.Fields.Item("U_Password").Value.ToString, MotDPasse, False), False) & ";SERVERNODE= " & oRecordSet.Fields.Item("U_Server").Value.ToString & ":" & oRecordSet.Fields.Item("U_Port").Value.ToString & ";DATABASE=" & StrClean(SBOcomp.CompanyDB, False) & "'")
                Else
                    Adocn.Execute("EXEC master.dbo.sp_addlinkedserver @server = N'" & StrClean(LinkedServerName, False) & "', @srvproduct=N'" & StrClean(LinkedServerName, False) & "', @provider=N'MSDASQL', @provstr=N'DRIVER={HDBODBC32};UID=" & StrClean(oRecordSet.Fields.Item("U_Login").Value.ToString, False) & ";PWD=" & StrClean(StrDecrypt(oRecordSet.Fields.Item("U_Password").Value.ToString, MotDPasse, False), False) & ";SERVERNODE= " & oRecordSet.Fields.Item("U_Server").Value.ToString & ":" & oRecordSet.Fields.Item("U_Port").Value.ToString & ";DATABASE=" & StrClean(SBOcomp.CompanyDB, False) & "'")
                End If

                ' Passing @locallogin NULL maps every local login to the same remote HANA user and
                ' password.
                Adocn.Execute("EXEC master.dbo.sp_addlinkedsrvlogin @rmtsrvname=N'" & StrClean(LinkedServerName, False) & "',@useself=N'False',@locallogin=NULL,@rmtuser=N'" & StrClean(oRecordSet.Fields.Item("U_Login").Value.ToString, False) & "',@rmtpassword='" & StrClean(StrDecrypt(oRecordSet.Fields.Item("U_Password").Value.ToString, MotDPasse, False), False) & "'")
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'collation compatible', @optvalue=N'false'")
                ' Data access is enabled so the linked server can be queried, while the RPC
                ' options below stay off.
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'data access', @optvalue=N'true'")
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'dist', @optvalue=N'false'")
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'pub', @optvalue=N'false'")
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'rpc', @optvalue=N'false'")
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'rpc out', @optvalue=N'false'")
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'sub', @optvalue=N'false'")
                ' For both connect and query timeout, a value of 0 makes SQL Server fall back to
                ' its server-wide defaults rather than a per-server limit.
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'connect timeout', @optvalue=N'0'")
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'collation name', @optvalue=null")
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'lazy schema validation', @optvalue=N'false'")
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'query timeout', @optvalue=N'0'")
                ' Comparisons then use the remote HANA collation, because collation compatible was
                ' set to false above.
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'use remote collation', @optvalue=N'true'")
                Adocn.Execute("EXEC master.dbo.sp_serveroption @server=N'" & StrClean(LinkedServerName, False) & "', @optname=N'remote proc transaction promotion', @optvalue=N'true'")
            Else
                Throw New Exception("Paramètres insuffisants")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the box only when it is empty, so repeated calls do not duplicate entries. A name such
    ''' as dst_MSSQL2016 is added as "MSSQL2016" for MSSQL or MSSQL_AND_HANA, and a HANA name only
    ''' for HANA or MSSQL_AND_HANA.
    ''' </summary>
    Public Shared Sub CBLoadServerType(ByVal pCB As System.Windows.Forms.ComboBox, Optional ByVal pSuppServType As SBOTools.SupportedServerType = SBOTools.SupportedServerType.MSSQL)
        Dim value As String
        If pCB.Items.Count = 0 Then
            For Each value In [Enum].GetNames(GetType(SAPquadaTec.BoDataServerTypes))
                'first "substring" is to remove the "dst_" prefix from enumeration names
                If (value.Contains("MSSQL") AndAlso (pSuppServType = SBOTools.SupportedServerType.MSSQL OrElse pSuppServType = SBOTools.SupportedServerType.MSSQL_AND_HANA)) OrElse (value.Contains("HANA") AndAlso (pSuppServType = SBOTools.SupportedServerType.HANA OrElse pSuppServType = SBOTools.SupportedServerType.MSSQL_AND_HANA)) Then
                    pCB.Items.Add(value.Substring(4))
                End If
            Next value
        End If
    End Sub


    ''' <summary>
    ''' Adds every WhsName from OWHS unchecked, in query order. The recordset is released only on
    ''' the normal path.
    ''' </summary>
    Public Shared Sub CLBLoadStores(ByVal pCLB As System.Windows.Forms.CheckedListBox)
        If pCLB.Items.Count = 0 Then
            Dim oRecordSet As SAPquadaTec.Recordset = CType(SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset), SAPquadaTec.Recordset)
            Dim sSQL As String = "SELECT ""WhsCode"", ""WhsName"" FROM ""OWHS"""
            oRecordSet.DoQuery(sSQL)
            While Not oRecordSet.EoF
                pCLB.Items.Add(oRecordSet.Fields.Item("WhsName").Value.ToString(), False)
                oRecordSet.MoveNext()
            End While
            If IsComObject(oRecordSet) Then ReleaseComObject(oRecordSet)
        End If
    End Sub

    ''' <summary>
    ''' The recordset is created before the emptiness check, so it is released on every path,
    ''' including errors. Failures go to the status bar and are not thrown to the caller.
    ''' </summary>
    Public Shared Sub CLBLoadZU(ByVal pCLB As System.Windows.Forms.CheckedListBox, ByVal idTable As String)

        Dim oRecordSet As SAPquadaTec.Recordset = CType(SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset), SAPquadaTec.Recordset)
        Try
            If pCLB.Items.Count = 0 Then
                ' Lists the Descr of every CUFD row for the given TableID, one unchecked item
                ' each.
                Dim sSQL As String = "SELECT ""Descr"" FROM ""CUFD"" TZU WHERE TZU.""TableID"" = '" & StrClean(idTable, False) & "'"
                oRecordSet.DoQuery(sSQL)
                While Not oRecordSet.EoF
                    pCLB.Items.Add(oRecordSet.Fields.Item("Descr").Value.ToString(), False)
                    oRecordSet.MoveNext()
                End While
            End If
            If IsComObject(oRecordSet) Then ReleaseComObject(oRecordSet)
        Catch ex As Exception
            If IsComObject(oRecordSet) Then ReleaseComObject(oRecordSet)
            SetStatusBarMessage("SBOTools : CLBLoadZU : " + ex.Message, BoMessageTime.bmt_Long, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds every OPLN ListName once, only when the combo is empty.
    ''' </summary>
    Public Shared Sub CBLoadListePrix(ByVal pCB As System.Windows.Forms.ComboBox)
        If pCB.Items.Count = 0 Then
            Dim oRecordSet As SAPquadaTec.Recordset = CType(SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset), SAPquadaTec.Recordset)
            Dim sSQL As String = "SELECT ""ListName"" FROM ""OPLN"""

            oRecordSet.DoQuery(sSQL)
            While Not oRecordSet.EoF
                pCB.Items.Add(oRecordSet.Fields.Item("ListName").Value.ToString())
                oRecordSet.MoveNext()
            End While
            If IsComObject(oRecordSet) Then ReleaseComObject(oRecordSet)
        End If
    End Sub
    ''' <summary>
    ''' Reverses ServerType2Str by restoring the four-character prefix: "MSSQL2016" parses to
    ''' dst_MSSQL2016. Enum.Parse is case-sensitive here and throws on a name the enum lacks.
    ''' </summary>
    Public Shared Function Str2ServerType(ByVal pStr As String) As SAPquadaTec.BoDataServerTypes
        Return [Enum].Parse(GetType(SAPquadaTec.BoDataServerTypes), "dst_" & pStr)
    End Function
    ''' <summary>
    ''' Drops the first four characters of the enum member name, the same cut CBLoadServerType
    ''' makes.
    ''' </summary>
    Public Shared Function ServerType2Str(ByVal pType As SAPquadaTec.BoDataServerTypes) As String
        Return [Enum].GetName(GetType(SAPquadaTec.BoDataServerTypes), pType).Substring(4)
    End Function

    ''' <summary>
    ''' Builds a map from object type code to display name. It holds every BoObjectTypes value plus
    ''' any extra codes that appear only in the file.
    ''' </summary>
    Public Shared Function GetObjectTypeList() As Hashtable
        Dim result As New Hashtable
        Try
            Dim objTypes As New Hashtable
            Dim buf As String
            Dim sr As New StreamReader(GetEmbeddedFile("resObjectTypesNames.txt"))

            ' The first ReadLine discards the header line. The loop then stops at the first blank
            ' line or at end of file, since a Nothing line compares equal to "".
            buf = sr.ReadLine()
            buf = sr.ReadLine()

            'reads file until we reach EOF
            Do While buf <> ""
                ' Field 0 is the type code and field 1 its name. A code repeated in the file makes
                ' Hashtable.Add throw, which the outer Catch rewraps.
                objTypes.Add(buf.Split(";")(0), buf.Split(";")(1))
                buf = sr.ReadLine()
            Loop

            sr.Close()

            ' If the interop assembly cannot be resolved, typ is Nothing and GetValues throws. The
            ' outer Catch then reports it.
            Dim typ As Type = Type.GetType("SAPquadaTec.BoObjectTypes,Interop.SAPquadaTec", False, True)
            Dim x As Integer
            Dim objType As String = "-1"
            Dim objTypeStr As String = ""

            For x = 0 To System.Enum.GetValues(typ).Length - 1
                objType = System.Enum.GetValues(typ)(x)
                Try
                    ' An enum value with no file entry makes ToString fail on Nothing. It is kept
                    ' with an empty name and announced on the status bar.
                    objTypeStr = objTypes(objType).ToString
                Catch ex As Exception
                    objTypeStr = ""
                    SetStatusBarMessage("ObjType " & objType & " est manquant dans le fichier resObjectTypesNames.txt", BoMessageTime.bmt_Short, False)
                End Try
                result.Add(objType, objTypeStr)
            Next

            ' Codes that exist in the file but not in the enum are appended with their file names.
            For Each o As String In objTypes.Keys
                If result(o) Is Nothing Then
                    result.Add(o, objTypes(o).ToString)
                End If
            Next

            Return result

        Catch ex As Exception
            Throw New Exception("GetObjectTypeListe : " & ex.Message & vbCrLf & "StackTrace : " & ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Returns the code for a name, ignoring case. For a line "A;bc;…", the input "BC" returns "A",
    ''' and an input not in the file is returned unchanged. The Static map is built once and shared
    ''' by all later calls.
    ''' </summary>
    Public Shared Function GetObjectTypeFromStrings(ByVal pStrObjectString As String) As String
        Static objTypes As Hashtable = Nothing
        If objTypes Is Nothing Then
            objTypes = New Hashtable
            Dim sr As New StreamReader(GetEmbeddedFile("resObjectTypesNames.txt"))
            Dim buf As String = sr.ReadLine()
            Dim sep() As String
            buf = sr.ReadLine()

            Do While buf <> ""
                sep = buf.Split(";")
                objTypes.Add(sep(1).ToUpper, sep(0))
                buf = sr.ReadLine()
            Loop

            sr.Close()
        End If

        Try
            ' A Nothing argument makes ToUpper throw, which surfaces as the "not defined" message.
            If objTypes.ContainsKey(pStrObjectString.ToUpper) Then
                Return objTypes(pStrObjectString.ToUpper)
            Else
                Return pStrObjectString
            End If
        Catch ex As Exception
            Throw New Exception("GetObjectTypeFromStrings : L'objType " & pStrObjectString & " n'est pas définit dans le fichier")
        End Try
    End Function

    ''' <summary>
    ''' Caches, per type code, field 2 (a table suffix) and field 3 (a flag) joined by "|". The map
    ''' is built once and reused.
    ''' </summary>
    Public Shared Function GetObjectKeyFromStrings(ByVal pStrObjectString As String, ByVal pStrObjectKey As String) As String
        Static objKeys As Hashtable = Nothing
        If objKeys Is Nothing Then
            objKeys = New Hashtable
            Dim sr As New StreamReader(GetEmbeddedFile("resObjectTypesNames.txt"))
            Dim buf As String = sr.ReadLine()
            Dim sep() As String
            buf = sr.ReadLine()

            Do While buf <> ""
                sep = buf.Split(";")
                objKeys.Add(sep(0), sep(2) & "|" & sep(3))
                buf = sr.ReadLine()
            Loop

            sr.Close()
        End If

        Try
            ' With flag "1", the key is a DocNum and is turned into a DocEntry. For a line
            ' "A;b;RDR;1" and key "100", the query is SELECT "DocEntry" FROM "ORDR" WHERE "DocNum"
            ' = '100', and GetSelect's result is returned. Flag "0" returns the key as given.
            Select Case objKeys(pStrObjectString).ToString.Split("|")(1)
                Case "1"
                    Return GetSelect("SELECT ""DocEntry"" FROM ""O" & objKeys(pStrObjectString).ToString.Split("|")(0) & """ WHERE ""DocNum"" = '" & StrClean(pStrObjectKey, False) & "'")
                Case "0"
                    Return pStrObjectKey
                Case Else
                    ' Every exception in this Try, including this one and an unknown code, is
                    ' rethrown with the "not defined" message below.
                    Throw New Exception("GetObjectKeyFromStrings : L'objType " & pStrObjectString & " n'a pas de statut de document (0 ou 1) dans le fichier.")
            End Select
        Catch ex As Exception
            Throw New Exception("GetObjectKeyFromStrings : L'objType " & pStrObjectString & " n'est pas définit dans le fichier")
        End Try
    End Function
    ''' <summary>
    ''' Reads the single CRD1 row for the partner, address name and type; bill-to maps to "B" and
    ''' every other type to "S". It returns "" when no row exists, otherwise the formatted text of
    ''' clsAddressFormater. The Using block disposes the manager on both returns.
    ''' </summary>
    Public Shared Function GetAddressDescription(ByVal pCardCode As String, ByVal pAddressName As String, ByVal pAddressType As BoAddressType) As String
        Using BOM As New DI.BusinessObjectManager(Nothing)
            Dim oRs As SAPquadaTec.Recordset = BOM.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            Dim sSQL As String
            sSQL = "SELECT * FROM ""CRD1"" WHERE ""CardCode"" = '" & StrClean(pCardCode, False) & "' AND ""Address"" = '" & StrClean(pAddressName, False) & "' AND ""AdresType"" = '" & IIf(pAddressType = BoAddressType.bo_BillTo, "B", "S") & "'"
            oRs.DoQuery(sSQL)
            If oRs.EoF Then
                Return ""
            End If

            Dim clsAdd As New clsAddressFormater
            ' The address name becomes the title; each column below fills one formatter property.
            clsAdd.Titre = pAddressName
            clsAdd.NRue = GetStr(oRs.Fields.Item("StreetNo").Value, False)  'Numéro de Rue
            clsAdd.Rue = GetStr(oRs.Fields.Item("Street").Value, False)     'Rue
            clsAdd.Batiments = GetStr(oRs.Fields.Item("Block").Value, False)  'Batiments
            clsAdd.Ville = GetStr(oRs.Fields.Item("City").Value, False)      'Ville
            clsAdd.CP = GetStr(oRs.Fields.Item("ZipCode").Value, False)    'Code Postal
            clsAdd.District = GetStr(oRs.Fields.Item("County").Value, False) 'Département
            clsAdd.CodeEtatFederal = GetStr(oRs.Fields.Item("State").Value, False)  'Etat fédéral
            clsAdd.CodePays = GetStr(oRs.Fields.Item("Country").Value, False)     'Code Pays
            clsAdd.NRue = GetStr(oRs.Fields.Item("StreetNo").Value, False)     'Numéro de Rue
            clsAdd.BatimentsEtagePorte = GetStr(oRs.Fields.Item("Building").Value, False)      'Autres Batiments/étage/Porte
            clsAdd.CodeLieuFonction = GetStr(oRs.Fields.Item("GlblLocNum").Value, False) 'Code SIRET

            Return clsAdd.ToString
        End Using
    End Function
    ''' <summary>
    ''' Holds the inputs for loading one form from XML and, after Load, the resulting form.
    ''' </summary>
    Private Class FormLoader
        Friend AppName As String
        Friend XML As XmlDocument
        Friend FormUID As String
        Friend Form As SAPbouiCOM.Form
        ''' <summary>
        ''' Passed as-is to FormLoadSettings; it stays empty unless the caller sets it.
        ''' </summary>
        Friend ForceKeyName As String = ""

        Friend Sub Load()
            ' The form UID must be read from the XML before loading, because the settings call and
            ' the forms lookup both use it.
            Me.FormUID = Me.XML.SelectSingleNode("/Application/forms/action/form/@uid").Value

            ' The form is created hidden and made visible only after FormLoadSettings. It
            ' therefore first appears with its saved settings applied.
            FormXMLSetVisible(Me.XML, False)
            SBOapp.LoadBatchActions(StrCleanInnerXML(Me.XML.InnerXml, False))
            FormLoadSettings(Me.AppName, Me.FormUID, True, False, Me.ForceKeyName)

            Me.Form = SBOforms.Item(Me.FormUID)
            Me.Form.Visible = True
        End Sub
    End Class

    Partial Public Class clsAddressFormater

        'ToString variables

    End Class

    ''' <summary>
    ''' License form events go to LicenseLib and search dialog events to frmSearch, and stop there.
    ''' Exceptions are shown in a message box instead of propagating into the UI API event call.
    ''' </summary>
    Private Shared Sub SBOapp_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOapp.ItemEvent
        Try
            If pVal.FormTypeEx = "IXVINOR_Licence" Then
                LicenseLib.FrmLicense_ItemEvent(FormUID, pVal, BubbleEvent)
                Exit Sub
            End If
            ' Events of any other form type fall through with no action, leaving BubbleEvent as it
            ' was passed in.
            If pVal.FormTypeEx = "IXVINOR_Search" Then
                frmSearch.ItemEvents(FormUID, pVal, BubbleEvent)
                Exit Sub
            End If


        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, vbCritical, "Exception SBOTOOLS")
        End Try
    End Sub


End Class
