Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

''' <summary>
''' Outils partagés : nettoyage de textes pour SQL et XML, nombres et dates, fichiers, paramètres
''' dans le registre, MD5, cryptage symétrique, signature RSA, CSV.
''' </summary>
Public Module Objets

    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    ' Caractères interdits en XML 1.0 (les moitiés de paires UTF-16 sont gardées)
    Private ReadOnly CarsInterditsXML As New Regex("[^\t\n\r\u0020-\uFFFD]|[\uFEFF\uFFFE]")
    Private _RSA As RSACryptoServiceProvider

#Region "Textes"

    ''' <summary>Texte d'une valeur de base : Nothing et DBNull donnent "".</summary>
    Public Function GetStr(pValeur As Object, Optional pTrim As Boolean = False) As String
        If pValeur Is Nothing OrElse IsDBNull(pValeur) Then Return ""
        Return If(pTrim, pValeur.ToString.Trim, pValeur.ToString)
    End Function

    ''' <summary>Texte à placer entre quotes dans une requête SQL : les ' sont doublées, les NUL supprimés.</summary>
    Public Function StrClean(pTexte As Object, Optional pTrim As Boolean = False) As String
        Return GetStr(pTexte, pTrim).Replace(vbNullChar, "").Replace("'", "''")
    End Function

    ''' <summary>Texte d'une valeur ou d'un attribut XML (&amp; &lt; &gt; " ' échappés).</summary>
    Public Function StrCleanXML(pTexte As Object) As String
        Return Security.SecurityElement.Escape(CarsInterditsXML.Replace(GetStr(pTexte), ""))
    End Function

    ''' <summary>
    ''' Nettoie un document XML entier : supprime les caractères interdits (NUL, BOM…). Sauf
    ''' pGarderApostrophes, les ' deviennent &amp;apos; (attributs mis entre "), ce qui garde le
    ''' même XML et permet de le placer dans un littéral SQL.
    ''' </summary>
    Public Function StrCleanInnerXML(pXML As String, Optional pGarderApostrophes As Boolean = False) As String
        Dim s As String = CarsInterditsXML.Replace(GetStr(pXML), "")
        If pGarderApostrophes OrElse s.IndexOf("'"c) < 0 Then Return s
        Dim sb As New StringBuilder(s.Length + 64)
        Dim i As Integer = 0, bBalise As Boolean = False, cQuote As Char = ChrW(0)
        While i < s.Length
            Dim c As Char = s(i)
            If bBalise Then
                If cQuote = ChrW(0) Then
                    If c = "'"c OrElse c = """"c Then
                        cQuote = c : sb.Append(""""c)
                    Else
                        sb.Append(c) : If c = ">"c Then bBalise = False
                    End If
                ElseIf c = cQuote Then
                    cQuote = ChrW(0) : sb.Append(""""c)
                Else
                    sb.Append(If(c = "'"c, "&apos;", If(c = """"c, "&quot;", CStr(c))))
                End If
            ElseIf c = "<"c Then
                ' Commentaire ou CDATA : copié jusqu'à sa fin, ' sorti du CDATA
                Dim sFin As String = If(String.CompareOrdinal(s, i, "<!--", 0, 4) = 0, "-->", If(String.CompareOrdinal(s, i, "<![CDATA[", 0, 9) = 0, "]]>", Nothing))
                If sFin Is Nothing Then
                    bBalise = True : sb.Append(c)
                Else
                    Dim j As Integer = s.IndexOf(sFin, i + 4, StringComparison.Ordinal)
                    j = If(j < 0, s.Length, j + sFin.Length)
                    sb.Append(s.Substring(i, j - i).Replace("'", If(sFin = "-->", "&apos;", "]]>&apos;<![CDATA[")))
                    i = j - 1
                End If
            Else
                sb.Append(If(c = "'"c, "&apos;", CStr(c)))
            End If
            i += 1
        End While
        Return sb.ToString
    End Function

    ''' <summary>XML pour l'API DI : nettoyé, avec la déclaration UTF-16 des chaînes qu'elle lit.</summary>
    Public Function StrCleanInnerXMLForDIAPI(pXML As String) As String
        Dim s As String = Regex.Replace(StrCleanInnerXML(pXML, True), "^\s*<\?xml[^>]*\?>", "")
        Return "<?xml version=""1.0"" encoding=""UTF-16""?>" & s
    End Function

    ''' <summary>Nom sûr pour un champ ou un dossier : tout caractère hors lettres, chiffres et _ devient _.</summary>
    Public Function CleanNomChamp(pNom As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In GetStr(pNom).Trim
            sb.Append(If(Char.IsLetterOrDigit(c) OrElse c = "_"c, c, "_"c))
        Next
        Return sb.ToString
    End Function

    Public Function StrRemoveEnd(pTexte As String, pFin As String) As String
        If pTexte IsNot Nothing AndAlso Not String.IsNullOrEmpty(pFin) AndAlso pTexte.EndsWith(pFin, StringComparison.Ordinal) Then Return pTexte.Substring(0, pTexte.Length - pFin.Length)
        Return pTexte
    End Function

    ''' <summary>Découpe une ligne CSV ; un champ entre guillemets peut contenir le séparateur ("" = ").</summary>
    Public Function StrSplitWithDblQuote(pLigne As String, pSeparateur As String) As String()
        Dim lst As New List(Of String), sb As New StringBuilder, bGuillemets As Boolean = False
        Dim s As String = GetStr(pLigne), i As Integer = 0
        While i < s.Length
            If s(i) = """"c Then
                If bGuillemets AndAlso i + 1 < s.Length AndAlso s(i + 1) = """"c Then
                    sb.Append(""""c) : i += 1
                Else
                    bGuillemets = Not bGuillemets
                End If
            ElseIf Not bGuillemets AndAlso String.CompareOrdinal(s, i, pSeparateur, 0, pSeparateur.Length) = 0 Then
                lst.Add(sb.ToString) : sb.Clear() : i += pSeparateur.Length - 1
            Else
                sb.Append(s(i))
            End If
            i += 1
        End While
        lst.Add(sb.ToString)
        Return lst.ToArray
    End Function

#End Region

#Region "Nombres et dates"

    ' Lit un nombre quel que soit le séparateur décimal ("1 234,5" ou "1234.5")
    Private Function TryVal(pValeur As Object, ByRef pResultat As Double) As Boolean
        pResultat = 0
        If pValeur Is Nothing OrElse IsDBNull(pValeur) Then Return False
        If TypeOf pValeur Is String OrElse TypeOf pValeur Is Char Then
            Dim s As String = Regex.Replace(pValeur.ToString, "[\s\u00A0\u202F]", "").Replace(",", ".")
            Return Double.TryParse(s, NumberStyles.Float, Inv, pResultat)
        End If
        Try
            pResultat = Convert.ToDouble(pValeur, Inv)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Nombre lu dans un texte ou une valeur ; 0 si vide, sinon le début numérique du texte.</summary>
    Public Function xVal(pValeur As Object) As Double
        Dim d As Double
        If TryVal(pValeur, d) Then Return d
        Return Val(GetStr(pValeur).Replace(",", "."))
    End Function

    ''' <summary>Nombre d'une valeur de base, ou pDefaut si elle est vide ou non numérique.</summary>
    Public Function GetVal(pValeur As Object, Optional pDefaut As Double = 0) As Double
        Dim d As Double
        Return If(TryVal(pValeur, d), d, pDefaut)
    End Function

    Public Function GetDate(pValeur As Object, Optional pDefaut As Date = Nothing) As Date
        If pValeur Is Nothing OrElse IsDBNull(pValeur) Then Return pDefaut
        If TypeOf pValeur Is Date Then Return CDate(pValeur)
        Dim d As Date = Str2DateFr(pValeur.ToString)
        Return If(d = Date.MinValue, pDefaut, d)
    End Function

    ''' <summary>
    ''' Littéral numérique SQL/XML (point décimal, sans séparateur de milliers). Une valeur vide
    ''' donne NULL si pNullSiVide, sinon 0.
    ''' </summary>
    Public Function ValClean(pValeur As Object, Optional pAvecQuotes As Boolean = False, Optional pPointDecimal As Boolean = True, Optional pNullSiVide As Boolean = True) As String
        Dim d As Double, s As String
        If TypeOf pValeur Is String AndAlso TryVal(pValeur, d) Then
            s = Regex.Replace(CStr(pValeur), "[\s\u00A0\u202F]", "").Replace(",", ".")
        ElseIf TypeOf pValeur Is Decimal Then
            s = CDec(pValeur).ToString(Inv)
        ElseIf TryVal(pValeur, d) OrElse Not (pNullSiVide AndAlso GetStr(pValeur).Trim = "") Then
            If d = 0 Then d = xVal(pValeur)
            s = d.ToString("0.###############", Inv)
        Else
            Return "NULL"
        End If
        If Not pPointDecimal Then s = s.Replace(".", ",")
        Return If(pAvecQuotes, "'" & s & "'", s)
    End Function

    Public Function Min(pVal1 As Double, pVal2 As Double) As Double
        Return Math.Min(pVal1, pVal2)
    End Function

    Public Function Max(pVal1 As Double, pVal2 As Double) As Double
        Return Math.Max(pVal1, pVal2)
    End Function

    ''' <summary>Date SQL neutre (yyyyMMdd[ HH:mm:ss]) ; "" pour une date vide.</summary>
    Public Function Date2SQL(pDate As Date, Optional pAvecHeure As Boolean = False, Optional pAvecQuotes As Boolean = False) As String
        If pDate = Date.MinValue Then Return ""
        Dim s As String = pDate.ToString(If(pAvecHeure, "yyyyMMdd HH:mm:ss", "yyyyMMdd"), Inv)
        Return If(pAvecQuotes, "'" & s & "'", s)
    End Function

    ''' <summary>Lit une date française (dd/MM/yyyy[ HH:mm:ss]) ; Date.MinValue si illisible.</summary>
    Public Function Str2DateFr(pTexte As String) As Date
        Dim d As Date
        If Date.TryParse(GetStr(pTexte).Trim, CultureInfo.GetCultureInfo("fr-FR"), DateTimeStyles.None, d) Then Return d
        Return Nothing
    End Function

    Public Function Date2StrFr(pDate As Date) As String
        Return pDate.ToString("dd/MM/yyyy HH:mm:ss", Inv)
    End Function

    ''' <summary>Vrai si pVersion (ex. 1.2.10) est supérieure à pVersionRef (ex. 1.2.9).</summary>
    Public Function IsUpperVersion(pVersionRef As String, pVersion As String) As Boolean
        Dim a() As String = GetStr(pVersionRef).Trim.Split("."c), b() As String = GetStr(pVersion).Trim.Split("."c)
        For i As Integer = 0 To Math.Max(a.Length, b.Length) - 1
            Dim v1 As Double = If(i < a.Length, xVal(a(i)), 0), v2 As Double = If(i < b.Length, xVal(b(i)), 0)
            If v1 <> v2 Then Return v2 > v1
        Next
        Return False
    End Function

#End Region

#Region "Fichiers et système"

    ''' <summary>Dossier de l'application, avec le séparateur final si pAvecSeparateur.</summary>
    Public Function AppPath(Optional pAvecSeparateur As Boolean = True) As String
        Dim s As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar)
        Return If(pAvecSeparateur, s & IO.Path.DirectorySeparatorChar, s)
    End Function

    ''' <summary>Écrit (ou ajoute) un texte dans un fichier, UTF-8 par défaut. Rend False en cas d'échec, sauf pLeverErreur.</summary>
    Public Function FileWrite(pFichier As String, pTexte As String, Optional pAjout As Boolean = False, Optional pLeverErreur As Boolean = False, Optional pEncodage As Encoding = Nothing) As Boolean
        Try
            Using sw As New IO.StreamWriter(pFichier, pAjout, If(pEncodage, New UTF8Encoding(False)))
                sw.Write(pTexte)
            End Using
            Return True
        Catch ex As Exception
            If pLeverErreur Then Throw
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lit tout un fichier, même ouvert par un autre programme. Sans pEncodage : UTF-8, ou ANSI
    ''' (1252) si le contenu n'est pas de l'UTF-8. Rend "" en cas d'échec, sauf pLeverErreur.
    ''' </summary>
    Public Function FileRead(pFichier As String, Optional pSupprimer As Boolean = False, Optional pLeverErreur As Boolean = True, Optional pEncodage As Encoding = Nothing, Optional pTrim As Boolean = True) As String
        Try
            Dim b() As Byte
            Using fs As New IO.FileStream(pFichier, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite Or IO.FileShare.Delete)
                b = New Byte(CInt(fs.Length) - 1) {}
                Dim n As Integer = 0
                While n < b.Length
                    Dim lu As Integer = fs.Read(b, n, b.Length - n)
                    If lu = 0 Then Exit While
                    n += lu
                End While
            End Using
            Dim s As String
            If pEncodage IsNot Nothing Then
                s = pEncodage.GetString(b)
            Else
                Try
                    s = New UTF8Encoding(False, True).GetString(b)
                Catch ex As DecoderFallbackException
                    s = Encoding.GetEncoding(1252).GetString(b)
                End Try
            End If
            s = s.TrimStart(ChrW(&HFEFF))
            If pSupprimer Then IO.File.Delete(pFichier)
            Return If(pTrim, s.Trim, s)
        Catch ex As Exception
            If pLeverErreur Then Throw
            Return ""
        End Try
    End Function

    ''' <summary>Écrit un DataTable en CSV ; pDelimiteurTexte met les textes entre guillemets.</summary>
    Public Sub WriteDataTableInFile(pDT As DataTable, pSW As IO.TextWriter, Optional pSeparateur As String = ";", Optional pEntete As Boolean = True, Optional pDelimiteurTexte As Boolean = True)
        Dim Cellule = Function(v As Object, bTexte As Boolean) As String
                          Dim s As String = GetStr(v)
                          Return If(bTexte AndAlso pDelimiteurTexte, """" & s.Replace("""", """""") & """", s)
                      End Function
        Dim l As New List(Of String)
        If pEntete Then
            For Each col As DataColumn In pDT.Columns
                l.Add(Cellule(col.ColumnName, True))
            Next
            pSW.WriteLine(String.Join(pSeparateur, l))
        End If
        For Each dr As DataRow In pDT.Rows
            l.Clear()
            For Each col As DataColumn In pDT.Columns
                l.Add(Cellule(dr(col), col.DataType Is GetType(String) OrElse col.DataType Is GetType(Char)))
            Next
            pSW.WriteLine(String.Join(pSeparateur, l))
        Next
    End Sub

    ''' <summary>Écrit un DataTable dans un fichier CSV (windows-1252 par défaut).</summary>
    Public Sub WriteDataTableInFile(pDT As DataTable, pFichier As String, Optional pSeparateur As String = ";", Optional pEntete As Boolean = False, Optional pEncodage As Encoding = Nothing, Optional pAjout As Boolean = False)
        Using sw As New IO.StreamWriter(pFichier, pAjout, If(pEncodage, Encoding.GetEncoding(1252)))
            WriteDataTableInFile(pDT, sw, pSeparateur, pEntete, True)
        End Using
    End Sub

    ''' <summary>Remplace le contenu de pDest (créée si besoin) par les éléments de pSource.</summary>
    Public Sub CopyCol(pSource As Collection, ByRef pDest As Collection)
        If pSource Is pDest Then Return
        If pDest Is Nothing Then pDest = New Collection Else pDest.Clear()
        If pSource Is Nothing Then Return
        For Each o As Object In pSource
            pDest.Add(o)
        Next
    End Sub

    Public Function Is64BitProcess() As Boolean
        Return Environment.Is64BitProcess
    End Function

    Public Function GetSystemInfos() As String
        Return "Machine : " & Environment.MachineName & " / Utilisateur : " & Environment.UserDomainName & "\" & Environment.UserName & vbCrLf &
            "Système : " & Environment.OSVersion.VersionString & If(Environment.Is64BitOperatingSystem, " (64 bits)", " (32 bits)") & vbCrLf &
            "Processus : " & If(Is64BitProcess(), "64", "32") & " bits, CLR " & Environment.Version.ToString & ", " & Environment.ProcessorCount & " processeur(s), " & (Process.GetCurrentProcess.WorkingSet64 \ 1048576) & " Mo" & vbCrLf &
            "Application : " & AppPath(False)
    End Function

#End Region

#Region "Paramètres (registre : Local = HKCU, Global = HKLM, sous Software\<Application>\<Section>)"

    Private Function LireParam(pRacine As RegistryKey, pAppName As String, pSection As String, pCle As String, pDefaut As Object) As String
        Try
            Using k As RegistryKey = pRacine.OpenSubKey("Software\" & pAppName & "\" & pSection)
                If k IsNot Nothing Then
                    Dim v As Object = k.GetValue(pCle)
                    If v IsNot Nothing Then Return v.ToString
                End If
            End Using
        Catch ex As Exception ' registre illisible : valeur par défaut
        End Try
        ' Un défaut énuméré rend son numéro, comme CStr (ToString rendrait son nom)
        Return If(TypeOf pDefaut Is [Enum], CStr(pDefaut), GetStr(pDefaut))
    End Function

    Private Sub EcrireParam(pRacine As RegistryKey, pAppName As String, pSection As String, pCle As String, pValeur As Object)
        Using k As RegistryKey = pRacine.CreateSubKey("Software\" & pAppName & "\" & pSection)
            k.SetValue(pCle, GetStr(pValeur).Replace(vbNullChar, ""))
        End Using
    End Sub

    Public Function LocalGetSetting(pAppName As String, pSection As String, pCle As String, Optional pDefaut As Object = "") As String
        Return LireParam(Registry.CurrentUser, pAppName, pSection, pCle, pDefaut)
    End Function

    Public Sub LocalSaveSetting(pAppName As String, pSection As String, pCle As String, pValeur As Object)
        EcrireParam(Registry.CurrentUser, pAppName, pSection, pCle, pValeur)
    End Sub

    ''' <summary>Paramètre partagé par les utilisateurs et les services (pRacine : HKLM par défaut).</summary>
    Public Function GlobalGetSetting(pAppName As String, pSection As String, pCle As String, Optional pDefaut As Object = "", Optional pRacine As RegistryKey = Nothing) As String
        Return LireParam(If(pRacine, Registry.LocalMachine), pAppName, pSection, pCle, pDefaut)
    End Function

    Public Sub GlobalSaveSetting(pAppName As String, pSection As String, pCle As String, pValeur As Object, Optional pRacine As RegistryKey = Nothing)
        EcrireParam(If(pRacine, Registry.LocalMachine), pAppName, pSection, pCle, pValeur)
    End Sub

    ''' <summary>Supprime un paramètre partagé, ou toute sa section si pToutLaSection.</summary>
    Public Sub GlobalDropSetting(pAppName As String, pSection As String, pCle As String, Optional pToutLaSection As Boolean = False, Optional pRacine As RegistryKey = Nothing)
        Dim sChemin As String = "Software\" & pAppName & "\" & pSection
        Dim kRacine As RegistryKey = If(pRacine, Registry.LocalMachine)
        If pToutLaSection Then
            kRacine.DeleteSubKeyTree(sChemin, False)
        Else
            Using k As RegistryKey = kRacine.OpenSubKey(sChemin, True)
                If k IsNot Nothing Then k.DeleteValue(pCle, False)
            End Using
        End If
    End Sub

#End Region

#Region "Cryptographie"

    ''' <summary>MD5 d'un texte (UTF-8) : 32 caractères hexa si pHexa, sinon les 16 octets en ISO-8859-1 (clé TripleDES).</summary>
    Public Function MD5(pTexte As String, Optional pHexa As Boolean = False) As String
        Dim h() As Byte
        Using m As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            h = m.ComputeHash(Encoding.UTF8.GetBytes(GetStr(pTexte)))
        End Using
        If pHexa Then Return BitConverter.ToString(h).Replace("-", "").ToLowerInvariant
        Return Encoding.GetEncoding("ISO-8859-1").GetString(h)
    End Function

    ' TripleDES dont la clé est le MD5 du mot de passe
    Private Function TripleDESCle(pCle As String) As TripleDES
        Dim t As TripleDES = TripleDES.Create()
        Using m As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            t.Key = m.ComputeHash(Encoding.UTF8.GetBytes(GetStr(pCle)))
        End Using
        Return t
    End Function

    ''' <summary>Crypte un texte avec une clé (TripleDES, IV aléatoire en tête) ; résultat en Base64.</summary>
    Public Function StrCrypt(pTexte As String, pCle As String) As String
        If String.IsNullOrEmpty(pTexte) Then Return ""
        Using t As TripleDES = TripleDESCle(pCle)
            t.GenerateIV()
            Dim b() As Byte = Encoding.UTF8.GetBytes(pTexte)
            Dim c() As Byte = t.CreateEncryptor().TransformFinalBlock(b, 0, b.Length)
            Dim r(t.IV.Length + c.Length - 1) As Byte
            t.IV.CopyTo(r, 0) : c.CopyTo(r, t.IV.Length)
            Return Convert.ToBase64String(r)
        End Using
    End Function

    ''' <summary>Décrypte un texte de StrCrypt ; "" si vide ou si la clé ne convient pas (sauf pLeverErreur).</summary>
    Public Function StrDecrypt(pTexte As String, pCle As String, Optional pLeverErreur As Boolean = False) As String
        If String.IsNullOrEmpty(pTexte) Then Return ""
        Try
            Dim r() As Byte = Convert.FromBase64String(pTexte)
            Using t As TripleDES = TripleDESCle(pCle)
                Dim iv(t.BlockSize \ 8 - 1) As Byte
                Array.Copy(r, iv, iv.Length)
                t.IV = iv
                Return Encoding.UTF8.GetString(t.CreateDecryptor().TransformFinalBlock(r, iv.Length, r.Length - iv.Length))
            End Using
        Catch ex As Exception
            If pLeverErreur Then Throw
            Return ""
        End Try
    End Function

    ''' <summary>Charge la clé publique RSA (blob CSP en Base64, ou XML) qui vérifie les signatures.</summary>
    Public Sub RSALoadKeys(pClePublique As String)
        Try
            Dim rsa As New RSACryptoServiceProvider
            If GetStr(pClePublique).TrimStart.StartsWith("<") Then rsa.FromXmlString(pClePublique) Else rsa.ImportCspBlob(Convert.FromBase64String(pClePublique))
            _RSA = rsa
        Catch ex As Exception
            _RSA = Nothing
            Trace.WriteLine("Objets.RSALoadKeys : clé publique illisible : " & ex.Message)
        End Try
    End Sub

    ''' <summary>Vrai si pSignature (Base64) est la signature SHA-1 de pDonnees (UTF-8) par la clé chargée.</summary>
    Public Function RSAVerifySignature(pDonnees As String, pSignature As String) As Boolean
        If _RSA Is Nothing OrElse String.IsNullOrEmpty(pSignature) Then Return False
        Try
            Return _RSA.VerifyData(Encoding.UTF8.GetBytes(GetStr(pDonnees)), "SHA1", Convert.FromBase64String(pSignature.Trim))
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

    ''' <summary>Couple code / valeur (ex. élément de ComboBox) ; ToString selon TypeString.</summary>
    Public Class Duplet
        Public Enum enTypeString
            Code
            Value
            CodeValue
        End Enum

        Public Property Code As String
        Public Property Value As String
        Public Property TypeString As enTypeString

        Public Sub New(pCode As String, pValue As String, Optional pTypeString As enTypeString = enTypeString.CodeValue)
            Code = pCode : Value = pValue : TypeString = pTypeString
        End Sub

        Public Overrides Function ToString() As String
            Select Case TypeString
                Case enTypeString.Code : Return Code
                Case enTypeString.Value : Return Value
                Case Else : Return Code & " - " & Value
            End Select
        End Function
    End Class

End Module
