' Stand-in for the maker's Export wizard, which no registry serves: a plain form with just what
' frmMain calls, showing what it was handed.
Public Class ExportWizard
    Inherits Form

    Public Sub New(ByVal startupPath As String, ByVal server As String)
        Text = "Export wizard (stand-in)"
        Controls.Add(New Label With {.Dock = DockStyle.Fill, .Text = "Server: " & server & vbCrLf & "Startup path: " & startupPath})
    End Sub
End Class
