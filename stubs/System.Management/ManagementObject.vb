' Stand-in for WMI (System.Management), which Mono does not implement: it answers the one
' query BatchIt! makes, a volume's serial number.
Namespace System.Management

    Public Class ManagementObject

        Public Sub New(ByVal path As String)
        End Sub

        ''' <summary>
        ''' "VolumeSerialNumber" gives eight hex digits, as WMI does, read from this machine's own
        ''' identity: the first eight hex digits of /etc/machine-id.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                If propertyName <> "VolumeSerialNumber" Then Throw New ArgumentException("Not found: " + propertyName)
                Return IO.File.ReadAllText("/etc/machine-id").Substring(0, 8).ToUpperInvariant()
            End Get
        End Property

    End Class

End Namespace
