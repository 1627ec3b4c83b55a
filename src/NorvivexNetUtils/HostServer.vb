' Holds a host's name plus two flags recording which server kinds it offers.
Imports System.Windows.Forms


Namespace NorvivexNetUtils

    Public Structure HostServer
        Dim HaveSQLServer As Boolean
        Dim HaveTVSServer As Boolean
        Dim Name As String

    End Structure

End Namespace
