' SBOTools.SBOcomp et les paramètres du registre sont partagés : les tests tournent l'un après l'autre.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Bases des tests : un fichier SQLite de société neuf, et la MariaDB locale lancée par .ci/mariadb.</summary>
Public Module TestDb
    Public ReadOnly OdbcCnx As String = If(Environment.GetEnvironmentVariable("OBSATIX_TEST_ODBC"),
        "DRIVER={MariaDB Unicode};SERVER=127.0.0.1;PORT=33306;UID=root;PWD=;DATABASE=obsatix")

    ''' <summary>Crée une base de société vide et rend sa chaîne de connexion SQL Server.</summary>
    Public Function NewCompanyCnx(pNom As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "b1apl-tests")
        Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable("SAPQUADATEC_DATA", dir)
        Dim file As String = Path.Combine(dir, pNom & ".sqlite")
        IO.File.Delete(file)
        IO.File.WriteAllBytes(file, New Byte() {})
        Return "Provider=SQLNCLI11;Data Source=.;Initial Catalog=" & pNom
    End Function

    ''' <summary>Crée une base de société avec le schéma SAP du stand-in et rend la société DI connectée.</summary>
    Public Function NewDiCompany(pNom As String) As SAPquadaTec.Company
        NewCompanyCnx(pNom)
        Dim oCompany As New SAPquadaTec.Company With {.Server = ".", .CompanyDB = pNom, .UserName = "manager"}
        Assert.Equal(0, oCompany.Connect())
        Dim oRs As SAPquadaTec.Recordset = oCompany.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        oRs.DoQuery(IO.File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")))
        Return oCompany
    End Function

    ''' <summary>Démarre une extension comme le client SAP : base de société neuve, SAPBOUICOM_COMPANYDB, puis SBOTools.Connect.</summary>
    Public Function ConnectAddOn(pNom As String) As SAPquadaTec.Company
        NewDiCompany(pNom).Disconnect()
        Environment.SetEnvironmentVariable("SAPBOUICOM_COMPANYDB", pNom)
        SAPbouiCOM.Application.Current = Nothing
        Assert.True(LorriNo.SBOTools.Connect(), LorriNo.SBOTools.LastErrorString)
        Return LorriNo.SBOTools.SBOcomp
    End Function
End Module
