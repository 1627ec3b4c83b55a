' Stand-in for the maker's Import wizard, which no registry serves: a plain form with just what
' frmMain calls, showing what it was handed.
Public Class ImportWizard
    Inherits Form

    Private ReadOnly m_lblHanded As New Label With {.Dock = DockStyle.Fill}
    Private ReadOnly m_sHanded As String
    Private m_iPersianDate As Integer

    Public Sub New(ByVal startupPath As String, ByVal server As String, ByVal personId As Integer)
        Text = "Import wizard (stand-in)"
        m_sHanded = "Server: " & server & vbCrLf & "Person id: " & personId & vbCrLf & "Startup path: " & startupPath
        Controls.Add(m_lblHanded)
        PersianDate = 0
    End Sub

    Public Property PersianDate() As Integer
        Get
            Return m_iPersianDate
        End Get
        Set(ByVal value As Integer)
            m_iPersianDate = value
            m_lblHanded.Text = m_sHanded & vbCrLf & "PersianDate: " & value
        End Set
    End Property
End Class
