' Plain data holder for network addresses and mail settings; nullable port and timeout let an
' unset value differ from zero.
Imports System
Imports System.Net

Public Class InfoData

    Public Property LanIP As String
    Public Property WanIP As String
    Public Property DefaultGatewayIP As IPAddress
    Public Property Ssl As Boolean
    Public Property EmailFrom As String
    Public Property Server As String
    Public Property SavePassword As Boolean
    Public Property Password As String
    Public Property Port As Nullable(Of Integer)
    Public Property EmailTo As String
    Public Property Timeout As Nullable(Of Integer)

End Class
