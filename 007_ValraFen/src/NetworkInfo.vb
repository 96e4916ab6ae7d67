' Holds descriptive fields for one network entry and renders a one-line label built from a display
' name and an optional date; the private constructor leaves construction to code inside the class.
Partial Friend NotInheritable Class NetworkInfo

    Private _name As String
    Private _description As String
    Private _id As String
    Private _macAddress As String
    Private _ipAddress As String
    Private _subnetMask As String
    Private _gateway As String
    Private _dnsServer As String
    Private _interfaceType As String
    Private _status As String
    Private _lastSeen As Date
    Private _index As Integer
    Private _isSelected As Boolean

    Private Sub New()
        _isSelected = False
    End Sub

    Public Overrides Function ToString() As String
        Dim format As String = "Application: {0}, Valid until: {1}"
        Dim displayName As String = GetDisplayName()
        Dim dateText As String
        ' Date.MinValue means the key has no date, so the date part of the text stays blank.
        If GetTimestamp() <> Date.MinValue Then
            ' The custom pattern gives a four-digit year with two-digit month and day, joined by
            ' hyphens.
            dateText = GetTimestamp().ToString("yyyy-MM-dd")
        Else
            dateText = ""
        End If
        ' With a blank date the result ends in "Valid until: " followed by nothing.
        Return String.Format(format, displayName, dateText)
    End Function

End Class
