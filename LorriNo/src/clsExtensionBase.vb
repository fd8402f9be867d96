' Gives add-on extensions a remotable base. init stores the UI application, its forms and the
' company, copies them into SBOTools, renews the company's remoting lease and then gets an ADO
' connection from SBOTools. Subclasses must implement LoadFilter and may override CheckInstall.
' FilePath prefers a per-user copy of a file over DefaultDirectory.
Imports System.IO
Imports ObsaTix
Public MustInherit Class clsExtensionBase
    Inherits MarshalByRefObject
    Protected _AppName As String
    Public DefaultDirectory As String
    ''' <summary>
    ''' Passed to Renew on the company's lease in init.
    ''' </summary>
    Protected SboComp_LifeTime As TimeSpan
    Public LastErrorCode As Integer
    Public LastErrorDesc As String
    Public LasrErrorSource As String


    ' This ensures the object stays in memory when called by remoting clients
    Public Overrides Function InitializeLifetimeService() As Object
        Dim lease As Runtime.Remoting.Lifetime.ILease

        lease = Nothing
        Return lease
    End Function

    Public WriteOnly Property AppName() As String
        Set(ByVal value As String)
            _AppName = value
        End Set
    End Property
    Protected Function FilePath(pfileName As String) As String
        Dim measid As String
        Dim RepMeasBase As String
        Dim RepCourant As String

        measid = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
        RepMeasBase = measid + "\ZalteRen"

        RepCourant = RepMeasBase + "\" + Objets.CleanNomChamp(_AppName)
        ' If the file exists under ApplicationData\ZalteRen\<cleaned _AppName>, that path is
        ' returned. Otherwise DefaultDirectory\file is returned without checking that it exists.
        If File.Exists(RepCourant + "\" + pfileName) Then
            Return RepCourant + "\" + pfileName
        End If
        Return DefaultDirectory + "\" + pfileName
    End Function

    Public Sub init(pSboapp As SAPbouiCOM.Application,
                    ByRef pSbocomp As SAPquadaTec.Company)
        sboapp = pSboapp
        sboforms = sboapp.Forms
        sbocomp = pSbocomp
        SBOTools.SBOapp = sboapp
        SBOTools.SBOforms = sboforms
        SBOTools.SBOcomp = sbocomp
        Dim lease As Runtime.Remoting.Lifetime.ILease
        ' Throws InvalidCastException if the company object is not a MarshalByRefObject.
        lease = DirectCast(DirectCast(CObj(sbocomp), MarshalByRefObject).GetLifetimeService(), Runtime.Remoting.Lifetime.ILease)
        lease.Renew(SboComp_LifeTime)
        adocnSBO = SBOTools.GetADOcnx()
    End Sub


    Protected WithEvents sboapp As SAPbouiCOM.Application
    Protected sboforms As SAPbouiCOM.Forms
    Protected sbocomp As SAPquadaTec.Company
    Protected adocnSBO As ADODB.Connection

    Public MustOverride Function LoadFilter() As Boolean
    ''' <summary>
    ''' By default this reports success and leaves Modif unchanged.
    ''' </summary>
    Public Overridable Function CheckInstall(ByRef Modif As Boolean) As Boolean
        Return True
    End Function
End Class
