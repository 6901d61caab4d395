' Reads the client's JSON settings file into a ClientSettings object and rejects it unless every
' required value is present and in range. Load is the only entry point that validates. It
' deserializes the file and then calls the private Validate, which throws
' InvalidOperationException on the first rule that fails. A settings object returned by Load has
' therefore passed all checks, while one created with New has not. ManagedHostEntry items are
' checked in the same pass.
Imports System.IO
Imports System.Net
Imports System.Text.Json

Namespace Configuration
    Public Class ClientSettings
        ''' <summary>
        ''' Initializers act as defaults because the serializer sets only the properties present in
        ''' the JSON. A file without ProbeTcpPort keeps 15033, while a missing required string stays
        ''' empty and fails Validate.
        ''' </summary>
        Public Property SiteId As String = String.Empty
        Public Property CashDeskId As String = String.Empty
        Public Property ProbeHost As String = String.Empty
        Public Property ProbeTcpPort As Integer = 15033
        Public Property ServerEventUrl As String = String.Empty
        Public Property HeartbeatIntervalMs As Integer = 250
        Public Property AckTimeoutMs As Integer = 1000
        Public Property DropEscalationSeconds As Integer = 30
        Public Property DnsSentinelHost As String = String.Empty
        Public Property SentinelNormalIp As String = String.Empty
        Public Property SqlPort As Integer = 1433
        Public Property SwitchCheckIntervalSeconds As Integer = 30
        Public Property ConnectRetryDelayMs As Integer = 1000
        Public Property ManagedHosts As List(Of ManagedHostEntry) = New List(Of ManagedHostEntry)()

        Public Shared Function Load(configPath As String) As ClientSettings
            If Not File.Exists(configPath) Then
                Throw New FileNotFoundException("Fant ikke klientkonfigurasjon.", configPath)
            End If

            ' Matching ignores case and tolerates // comments and trailing commas, so a
            ' hand-edited file with "siteid" or a dangling comma still loads.
            Dim options As New JsonSerializerOptions() With {
                .PropertyNameCaseInsensitive = True,
                .ReadCommentHandling = JsonCommentHandling.Skip,
                .AllowTrailingCommas = True
            }

            Dim jsonText As String = File.ReadAllText(configPath)
            Dim settings As ClientSettings = JsonSerializer.Deserialize(Of ClientSettings)(jsonText, options)

            ' Deserialize gives Nothing when the whole file is the JSON literal null. Text that is
            ' not valid JSON throws JsonException from the line above instead.
            If settings Is Nothing Then
                Throw New InvalidOperationException("Kunne ikke lese klientkonfigurasjon.")
            End If

            settings.Validate()
            Return settings
        End Function

        ''' <summary>
        ''' Rules are checked in a fixed order and the first failure throws, so a file with several
        ''' problems reports only the earliest one; fixing it may reveal the next.
        ''' </summary>
        Private Sub Validate()
            If String.IsNullOrWhiteSpace(SiteId) Then
                Throw New InvalidOperationException("SiteId mangler i klientkonfigurasjonen.")
            End If

            If String.IsNullOrWhiteSpace(CashDeskId) Then
                Throw New InvalidOperationException("CashDeskId mangler i klientkonfigurasjonen.")
            End If

            If String.IsNullOrWhiteSpace(ProbeHost) Then
                Throw New InvalidOperationException("ProbeHost mangler i klientkonfigurasjonen.")
            End If

            ' Ports must lie in 1–65535, so 0 and 65536 are both rejected. SqlPort below uses the
            ' same range.
            If ProbeTcpPort <= 0 OrElse ProbeTcpPort > 65535 Then
                Throw New InvalidOperationException("ProbeTcpPort har ugyldig verdi.")
            End If

            If String.IsNullOrWhiteSpace(ServerEventUrl) Then
                Throw New InvalidOperationException("ServerEventUrl mangler i klientkonfigurasjonen.")
            End If

            If String.IsNullOrWhiteSpace(DnsSentinelHost) Then
                Throw New InvalidOperationException("DnsSentinelHost mangler i klientkonfigurasjonen.")
            End If

            If String.IsNullOrWhiteSpace(SentinelNormalIp) Then
                Throw New InvalidOperationException("SentinelNormalIp mangler i klientkonfigurasjonen.")
            End If

            ' The parsed address is discarded; only the check matters, and the property stays a
            ' string.
            Dim dummySentinelIp As IPAddress = Nothing
            If Not IPAddress.TryParse(SentinelNormalIp, dummySentinelIp) Then
                Throw New InvalidOperationException("SentinelNormalIp er ikke en gyldig IP-adresse.")
            End If

            If SqlPort <= 0 OrElse SqlPort > 65535 Then
                Throw New InvalidOperationException("SqlPort har ugyldig verdi.")
            End If

            ' Timing values only need to be positive. No upper bound is enforced, so 1 ms passes.
            If HeartbeatIntervalMs <= 0 Then
                Throw New InvalidOperationException("HeartbeatIntervalMs må være større enn 0.")
            End If

            If AckTimeoutMs <= 0 Then
                Throw New InvalidOperationException("AckTimeoutMs må være større enn 0.")
            End If

            If DropEscalationSeconds <= 0 Then
                Throw New InvalidOperationException("DropEscalationSeconds må være større enn 0.")
            End If

            If SwitchCheckIntervalSeconds <= 0 Then
                Throw New InvalidOperationException("SwitchCheckIntervalSeconds må være større enn 0.")
            End If

            If ConnectRetryDelayMs <= 0 Then
                Throw New InvalidOperationException("ConnectRetryDelayMs må være større enn 0.")
            End If

            ' A JSON "ManagedHosts": null replaces the default empty list with Nothing, hence the
            ' null test alongside the empty test.
            If ManagedHosts Is Nothing OrElse ManagedHosts.Count = 0 Then
                Throw New InvalidOperationException("ManagedHosts mangler i klientkonfigurasjonen.")
            End If

            ' Each entry needs a name and two parseable addresses. Entries are not compared with
            ' each other, so duplicate host names or identical primary and reserve addresses are
            ' accepted.
            For Each managedHost As ManagedHostEntry In ManagedHosts
                If String.IsNullOrWhiteSpace(managedHost.HostName) Then
                    Throw New InvalidOperationException("En oppføring i ManagedHosts mangler HostName.")
                End If

                If String.IsNullOrWhiteSpace(managedHost.PrimaryIp) Then
                    Throw New InvalidOperationException($"PrimaryIp mangler for host {managedHost.HostName}.")
                End If

                If String.IsNullOrWhiteSpace(managedHost.ReserveIp) Then
                    Throw New InvalidOperationException($"ReserveIp mangler for host {managedHost.HostName}.")
                End If

                Dim dummyPrimaryIp As IPAddress = Nothing
                If Not IPAddress.TryParse(managedHost.PrimaryIp, dummyPrimaryIp) Then
                    Throw New InvalidOperationException($"PrimaryIp er ugyldig for host {managedHost.HostName}.")
                End If

                Dim dummyReserveIp As IPAddress = Nothing
                If Not IPAddress.TryParse(managedHost.ReserveIp, dummyReserveIp) Then
                    Throw New InvalidOperationException($"ReserveIp er ugyldig for host {managedHost.HostName}.")
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' One host with two alternative addresses; its fields are checked only by
    ''' ClientSettings.Validate.
    ''' </summary>
    Public Class ManagedHostEntry
        Public Property HostName As String = String.Empty
        Public Property PrimaryIp As String = String.Empty
        Public Property ReserveIp As String = String.Empty
    End Class
End Namespace
