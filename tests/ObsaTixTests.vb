Imports ObsaTix
Imports ObsaTix.Objets

Public Class ObsaTixTests

    <Fact>
    Public Sub Objets_CleansTextForSqlAndXml()
        ' Each single quote is doubled so the text can sit inside an SQL literal.
        Assert.Equal("l''été", StrClean("l'été"))
        Dim xml As String = "<Regle Nom=""Liste d'été"" Type='ZU'><Sql>SELECT 'A' &amp; 1</Sql></Regle>"
        ' A trailing NUL is added; the result must contain no apostrophe yet load to the same XML
        ' tree as the original, so quotes are rewritten without changing what the document means.
        Dim propre As String = StrCleanInnerXML(xml & ChrW(0))
        Assert.DoesNotContain("'", propre)
        Dim avant As New Xml.XmlDocument, apres As New Xml.XmlDocument
        avant.LoadXml(xml) : apres.LoadXml(propre)
        Assert.Equal(avant.DocumentElement.OuterXml, apres.DocumentElement.OuterXml)
        ' A field in double quotes keeps its inner separator, a doubled quote becomes one, and a
        ' trailing separator yields a final empty field, giving four fields here.
        Assert.Equal({"a", "b;c", "d""e", ""}, StrSplitWithDblQuote("a;""b;c"";""d""""e"";", ";"))
    End Sub

    <Fact>
    Public Sub Objets_ParsesAndFormatsNumbersAndDates()
        ' A space as thousands separator and a comma as decimal mark are accepted; text that does
        ' not parse returns the given default, 7.
        Assert.Equal(1234.5, GetVal("1 234,5"))
        Assert.Equal(7.0, GetVal("abc", 7))
        Assert.Equal("12.5", ValClean("12,5"))
        ' Empty text becomes the SQL keyword NULL rather than an empty literal.
        Assert.Equal("NULL", ValClean(""))
        Assert.Equal("20240301 14:05:00", Date2SQL(New Date(2024, 3, 1, 14, 5, 0), True))
        Assert.Equal(New Date(2024, 3, 1), Str2DateFr("01/03/2024"))
        Assert.Equal(Date.MinValue, Str2DateFr("pas une date"))
    End Sub

    <Fact>
    Public Sub Objets_KeepsSettingsAndSecrets()
        ' A unique application name keeps runs apart; the key created under the current user is
        ' deleted afterwards.
        Dim app As String = "B1APL_Tests_" & Guid.NewGuid().ToString("N")
        Assert.Equal("défaut", LocalGetSetting(app, "Section", "Cle", "défaut"))
        LocalSaveSetting(app, "Section", "Cle", "valeur")
        Assert.Equal("valeur", LocalGetSetting(app, "Section", "Cle"))
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\" & app)

        Dim secret As String = StrCrypt("mot de passe", "clé")
        Assert.NotEqual("mot de passe", secret)
        Assert.Equal("mot de passe", StrDecrypt(secret, "clé"))
        ' Decrypting with another key must not give back the plain text.
        Assert.NotEqual("mot de passe", StrDecrypt(secret, "autre clé"))
    End Sub
End Class
