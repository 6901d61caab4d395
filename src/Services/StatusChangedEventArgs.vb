' Carries one snapshot of connection, DNS and reserve-switch state, with a message, to status
' event handlers; values are set only in the constructor, so each instance stays fixed once
' created.
Namespace Services
Public Class StatusChangedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Each argument maps by name onto the matching read-only property; none is checked, so a null
    ''' string passes through unchanged.
    ''' </summary>
    Public Sub New(message As String, isConnected As Boolean, reserveActive As Boolean, isLineConfirmedDown As Boolean, currentDnsIp As String, isDnsDifferentFromNormal As Boolean?, isReserveTcpReachable As Boolean?, canSwitchNow As Boolean?, decisionReason As String, nextCheckSeconds As Integer?, suppressLog As Boolean)
        Me.Message = message
        Me.IsConnected = isConnected
        Me.ReserveActive = reserveActive
        Me.IsLineConfirmedDown = isLineConfirmedDown
        Me.CurrentDnsIp = currentDnsIp
        Me.IsDnsDifferentFromNormal = isDnsDifferentFromNormal
        Me.IsReserveTcpReachable = isReserveTcpReachable
        Me.CanSwitchNow = canSwitchNow
        Me.DecisionReason = decisionReason
        Me.NextCheckSeconds = nextCheckSeconds
        Me.SuppressLog = suppressLog
    End Sub

    Public ReadOnly Property Message As String
    Public ReadOnly Property IsConnected As Boolean
    Public ReadOnly Property ReserveActive As Boolean
    Public ReadOnly Property IsLineConfirmedDown As Boolean
    Public ReadOnly Property CurrentDnsIp As String
    ''' <summary>
    ''' These three and NextCheckSeconds are nullable, so each can hold Nothing as a state apart
    ''' from any value.
    ''' </summary>
    Public ReadOnly Property IsDnsDifferentFromNormal As Boolean?
    Public ReadOnly Property IsReserveTcpReachable As Boolean?
    Public ReadOnly Property CanSwitchNow As Boolean?
    Public ReadOnly Property DecisionReason As String
    Public ReadOnly Property NextCheckSeconds As Integer?
    Public ReadOnly Property SuppressLog As Boolean

End Class
End Namespace
