Imports System.IO
Imports System.Text.Json
Imports Linjevakt.Client.Configuration
Imports Xunit

Public Class ClientSettingsTests
    Private Shared Function WriteSettings(jsonText As String) As String
        ' A fresh folder named by a new GUID gives each call its own file, so tests running side
        ' by side never read one another's settings.
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim configPath = Path.Combine(folder, "LinjevaktClient.json")
        File.WriteAllText(configPath, jsonText)
        Return configPath
    End Function

    ''' <summary>
    ''' A valid settings document in which the value of one key can be replaced.
    ''' </summary>
    Private Shared Function SettingsJson(Optional key As String = Nothing, Optional value As String = Nothing) As String
        ' Values are raw JSON fragments: strings carry their own quotes, so a test can put in a
        ' number, null or an array instead.
        Dim entries As New Dictionary(Of String, String) From {
            {"SiteId", """site-1"""},
            {"CashDeskId", """kasse-1"""},
            {"ProbeHost", """localhost"""},
            {"ServerEventUrl", """http://localhost:8080/events"""},
            {"DnsSentinelHost", """localhost"""},
            {"SentinelNormalIp", """127.0.0.1"""},
            {"ManagedHosts", "[{""HostName"":""kasse"",""PrimaryIp"":""127.0.0.1"",""ReserveIp"":""127.0.0.2""}]"}
        }
        ' An existing key is overwritten; a key not listed here, such as ProbeTcpPort or
        ' AckTimeoutMs, is added as a new entry.
        If key IsNot Nothing Then entries(key) = value
        ' Each pair becomes "key":value, so the default call yields
        ' {"SiteId":"site-1","CashDeskId":"kasse-1",...}.
        Return "{" & String.Join(",", entries.Select(Function(p) $"""{p.Key}"":{p.Value}")) & "}"
    End Function

    <Fact>
    Public Sub Load_ReadsGoodFileWithCommentTrailingCommaAndOtherCasing()
        ' Puts a line comment and the lowercase name "siteid" before the first key, then swaps the
        ' closing brace for ",}", so Load must accept comments, trailing commas and any casing of
        ' property names.
        Dim jsonText = SettingsJson().Replace("""SiteId""", "// butikk" & vbLf & """siteid""").TrimEnd("}"c) & ",}"

        Dim settings = ClientSettings.Load(WriteSettings(jsonText))

        Assert.Equal("site-1", settings.SiteId)
        Assert.Equal("127.0.0.2", settings.ManagedHosts.Single().ReserveIp)
        ' ProbeTcpPort is absent from the document, so 15033 has to come from the default Load
        ' applies.
        Assert.Equal(15033, settings.ProbeTcpPort)
    End Sub

    <Fact>
    Public Sub Load_MissingFileThrowsFileNotFound()
        ' A GUID-named file in the temp folder does not exist, which lets the test check the
        ' message Load gives in its place.
        Dim ex = Assert.Throws(Of FileNotFoundException)(
            Sub() ClientSettings.Load(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".json")))
        Assert.Equal("Fant ikke klientkonfigurasjon.", ex.Message)
    End Sub

    <Fact>
    Public Sub Load_NullDocumentIsRejected()
        ' "null" is valid JSON and parses without error, yet Load must still refuse the empty
        ' result.
        Dim ex = Assert.Throws(Of InvalidOperationException)(Sub() ClientSettings.Load(WriteSettings("null")))
        Assert.Equal("Kunne ikke lese klientkonfigurasjon.", ex.Message)
    End Sub

    <Fact>
    Public Sub Load_MalformedJsonThrowsJsonException()
        ' ThrowsAny also passes when a type derived from JsonException is thrown for the cut-off
        ' document.
        Assert.ThrowsAny(Of JsonException)(Sub() ClientSettings.Load(WriteSettings("{""SiteId"": ")))
    End Sub

    ''' <summary>
    ''' Each row replaces or adds one key. A single space counts as missing, 65536 is one past the
    ''' highest TCP port, and both a null and an empty ManagedHosts give the same message.
    ''' </summary>
    <Theory>
    <InlineData("CashDeskId", """ """, "CashDeskId mangler i klientkonfigurasjonen.")>
    <InlineData("ProbeTcpPort", "65536", "ProbeTcpPort har ugyldig verdi.")>
    <InlineData("AckTimeoutMs", "0", "AckTimeoutMs må være større enn 0.")>
    <InlineData("SentinelNormalIp", """localhost""", "SentinelNormalIp er ikke en gyldig IP-adresse.")>
    <InlineData("ManagedHosts", "null", "ManagedHosts mangler i klientkonfigurasjonen.")>
    <InlineData("ManagedHosts", "[]", "ManagedHosts mangler i klientkonfigurasjonen.")>
    <InlineData("ManagedHosts", "[{""HostName"":""kasse"",""PrimaryIp"":"" "",""ReserveIp"":""127.0.0.2""}]", "PrimaryIp mangler for host kasse.")>
    <InlineData("ManagedHosts", "[{""HostName"":""kasse"",""PrimaryIp"":""127.0.0.1"",""ReserveIp"":""reserve""}]", "ReserveIp er ugyldig for host kasse.")>
    Public Sub Load_ValidateRejectsFaultyValues(key As String, value As String, expectedMessage As String)
        Dim ex = Assert.Throws(Of InvalidOperationException)(Sub() ClientSettings.Load(WriteSettings(SettingsJson(key, value))))
        Assert.Equal(expectedMessage, ex.Message)
    End Sub
End Class
